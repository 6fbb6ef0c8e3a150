/*
 * Gathers the structural column to reinforce, loads any reinforcement data stored on it, checks
 * regional settings and family geometry, and, under Robot or RCad, writes reinforcement settings
 * back to the run context. The constructor captures the active Revit document, its rebar elements
 * and the current selection, then links three helpers so that ColumnModel is the shared element
 * source for BarCatalog and ModelView. OnCreate drives the main flow: reset lists, optionally pick
 * the Robot-selected column, run ValidateAndBuildRebar, load per-column stored parameters, then
 * apply parameter states. OnDataLoaded revalidates data after a load, and OnSetDialogs refreshes
 * the rebar model from it.
 */
#region
using Autodesk.REX.Common;

using REX.Common.Robot;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Sketch;
using REX.DReinfColumn;
using REX.DReinfColumn.Resources.Strings;
using REX.Common.Geometry;
using REX.Reinforcement;
using REX.Common.Revit.Geometry;
using REX.ContentGenerator.Rvt;
using REX.ContentGenerator.Rvt.Utilities;
using REX.Common;
using Autodesk.SOLRADEX.DataProvider;

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using RobotOM;

#endregion

namespace RebarExport
{
    partial class ColumnRebarExtension : REXExtensionObject, App.Dialogs.IDialogHandler
    {
        private const double Tolerance = 1e-05;
        private const double AngleTolerance = 0.0001;

        /// <summary>
        /// Shared element selector; the constructor makes it BarCatalog's ElementSource and
        /// ModelView's pattern, so clearing or filling its entries affects what both helpers see.
        /// </summary>
        protected ConcreteElements.ElementSelector ColumnModel;
        protected MountingParts.MountingPartPlacer ModelView;
        protected RebarLengths.RebarPathLengthCalculator BarCatalog;


        protected bool ShowProgress;
        
        protected int ProcessedCount;
        protected Autodesk.Revit.DB.Document ActiveDocument;

        /// <summary>
        /// The three rebar lists are created in the constructor and emptied at the start of each
        /// OnCreate; a non-empty ExistingRebars makes the Robot settings report IsReinfObject as
        /// true.
        /// </summary>
        private List<Autodesk.Revit.DB.Structure.Rebar> ExistingRebars = null;
        private List<Autodesk.Revit.DB.Structure.Rebar> PendingRebars = null;
        private List<Autodesk.Revit.DB.Structure.Rebar> ManagedRebars = null;

        private List<Autodesk.Revit.DB.Element> HostedElements = null;

        /// <summary>
        /// Enumerator over RebarElements, created in the constructor before any iteration takes
        /// place.
        /// </summary>
        private System.Collections.IEnumerator rebarEnumerator;

        private IList<Autodesk.Revit.DB.Element> RebarElements;
        private Autodesk.Revit.DB.ElementSet selectedElements;
        private Autodesk.Revit.UI.ExternalCommandData commandData;

        private REX.Common.Robot.RobotReinfSettings RobotSettings;

        private bool IsLoadPending = false;
        /// <summary>
        /// Set to true by OnDataLoaded whenever the loaded data's source program is anything other
        /// than RST.
        /// </summary>
        private bool ForceExport = false;
        /// <summary>
        /// Both are filled by ReadRobotSettings in OnCreate; only the first entry of
        /// SelectedColumnIds is ever matched against column ids.
        /// </summary>
        private bool HasSelectedColumn = false;
        private List<int> SelectedColumnIds = null;

        private bcl.RCColumn CurrentColumn;

        /// <summary>
        /// Direct cast of ThisExtension; it throws InvalidCastException if the extension is not a
        /// ColumnReinforcementExtension.
        /// </summary>
        private ColumnReinforcement.Calculation.ColumnReinforcementExtension Host;

        private bool IsModelChanged;
        private bool IsDialogShown;

        /// <summary>
        /// The rebar element list and the selection are captured once here from the active
        /// document, so later edits to the model do not update RebarElements or selectedElements.
        /// </summary>
        public ColumnRebarExtension(REXExtension Extension) : base(Extension)
        {

            commandData = Extension.Revit.CommandData();
            RebarElements = REXGeomUtility.FilterElements(commandData.Application.ActiveUIDocument.Document,
                                                 typeof(Autodesk.Revit.DB.Structure.Rebar));
            rebarEnumerator = RebarElements.GetEnumerator();
            selectedElements = commandData.Application.ActiveUIDocument.Selection.Elements;
            ActiveDocument = commandData.Application.ActiveUIDocument.Document;
            
            ExistingRebars = new List<Autodesk.Revit.DB.Structure.Rebar>();
            PendingRebars = new List<Autodesk.Revit.DB.Structure.Rebar>();
            ManagedRebars = new List<Autodesk.Revit.DB.Structure.Rebar>();

            HostedElements = new List<Autodesk.Revit.DB.Element>();


            // ColumnModel must already exist when the next lines link it into BarCatalog and
            // ModelView, so this creation order has to be kept.
            BarCatalog = new RebarLengths.RebarPathLengthCalculator(Extension);
            ModelView = new MountingParts.MountingPartPlacer(Extension);
            ColumnModel = new ConcreteElements.ElementSelector(Extension, App.Statuses.StatusCode.Failed);
            BarCatalog.ElementSource = ColumnModel;
            ModelView.SetCurrentPattern(ColumnModel);

            IsLoadPending = false;
            IsDialogShown = false;
            
            ShowProgress = true;

            Host = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
        }

        /// <summary>
        /// Turns off the errors dialog flag, then runs ValidateAndBuildRebar for the current run
        /// context; only when that returns false is an error entry with empty texts and a null
        /// argument added to the system error list.
        /// </summary>
        public virtual void ShowValidationErrors()
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension rexext = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            rexext.ExtensionContext.Control.ShowErrorsDialog = false;
            if (ValidateAndBuildRebar(rexext.ExtensionContext.Control.RunContext))
            {
                return;
            }
            rexext.System.SystemBase.Errors.AddError("", "", null);
        }

        /// <summary>
        /// canContinue records whether the user has agreed to continue with newer or invalid data,
        /// and ConfirmNewerData is asked at most until it returns false. skipToSettings bypasses
        /// validation, parameter loading and state application, but the Robot/RCad settings write
        /// at the end still runs.
        /// </summary>
        public virtual void OnCreate()
        {
            bool canContinue  = true;
            string useresettings_culturename = "";
            bool skipToSettings = false;

            ColumnReinforcement.Calculation.ColumnReinforcementExtension rexext = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;

            ManagedRebars.Clear();
            ExistingRebars.Clear();
            PendingRebars.Clear();

            HostedElements.Clear();

            // An unset source program defaults to RST, so the later RSA/SOLRADEX and non-RST
            // checks always compare against a concrete value.
            if (rexext.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.NotSet)
            {
                rexext.GetExtensionData().SourceProgram = eSourceProgram.RST;
            }

            bool loadLastSelected = false;

            if (rexext.ExtensionContext.Control.RunContext == "Robot")
            {
                bool hasColumns;
                bool hasBeams;
                bool hasBars;
                bool success;

                // Only success and HasSelectedColumn steer the flow here; the id list is used to
                // find the matching Revit column.
                success = ReadRobotSettings(out hasColumns, out hasBeams, out hasBars, out HasSelectedColumn, out SelectedColumnIds);
                if (success && HasSelectedColumn)
                {
                    try
                    {
                        // The Revit selection is replaced by a new set holding at most the one
                        // matching column; if no column id matches, the set stays empty.
                        selectedElements = new Autodesk.Revit.DB.ElementSet();
                        IList<Autodesk.Revit.DB.Element> elements = REXGeomUtility.FilterElements(commandData.Application.ActiveUIDocument.Document,
                                                             Autodesk.Revit.DB.BuiltInCategory.OST_StructuralColumns);
                        System.Collections.IEnumerator enumerator = elements.GetEnumerator();
                        while (enumerator.MoveNext())
                        {
                            Autodesk.Revit.DB.Element element = enumerator.Current as Autodesk.Revit.DB.Element;
                            if (element != null)
                            {
                                // Example: with SelectedColumnIds {1234, 5678}, only the column
                                // whose id is 1234 is taken, and the loop stops at the first
                                // match.
                                if (element.Id.IntegerValue == SelectedColumnIds[0])
                                {
                                    rexext.GetExtensionData().SelectedElementIndex = 0;
                                    // Caches and entries are cleared before AcceptElement so that
                                    // the selector and its dependent helpers hold only this
                                    // column.
                                    BarCatalog.ClearCaches();
                                    ColumnModel.ClearEntries();
                                    ModelView.ResetCache();

                                    selectedElements.Insert(element);
                                    ColumnModel.AcceptElement(element);
                                    // loadLastSelected is set only if the selector actually
                                    // accepted the element, which leads to OnSetDialogs for each
                                    // column later on.
                                    if (ColumnModel.GetEntryCount() > 0)
                                    {
                                        loadLastSelected = true;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                    catch (System.Exception)
                    {
                        // Any exception during the lookup asks the user, through ConfirmNewerData,
                        // whether to continue; if they agree, validation and parameter loading are
                        // skipped.
                        if (canContinue)
                        {
                            canContinue = rexext.ConfirmNewerData();
                        }
                        if (canContinue)
                        {
                            skipToSettings = true;
                        }
                    }
                }

                // When selection verification is requested in Robot context, OnCreate only reports
                // validation errors and returns, so the Robot settings write at the end does not
                // happen.
                if (!skipToSettings && rexext.ExtensionContext.Control.VerifySelection)
                {
                    ShowValidationErrors();
                    return;
                }
            }

            if (!skipToSettings && ValidateAndBuildRebar(rexext.ExtensionContext.Control.RunContext))
            {
                // One parameter state per selector entry, indexed the same way as
                // ColumnModel.GetFamilyInstance.
                var parameterStates = new REX.Common.REXParameter.ParameterState[ColumnModel.GetEntryCount()];
                int index;
                for (index = 0; index < ColumnModel.GetEntryCount(); index++)
                {
                    var el = ColumnModel.GetFamilyInstance(index);
                    parameterStates[index] = rexext.Revit.Parameters.State(el);

                    List<Autodesk.Revit.DB.Element> otherExtParams = new List<Autodesk.Revit.DB.Element>();
                    List<string> namesOfExtension = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(el, ref otherExtParams);

                    // Stored data is processed only for elements that carry this extension's name
                    // among their attached extension ids.
                    if (namesOfExtension.Contains(ThisApplication.Context2.Extension.Name))
                    {
                        // A failed load is classified by status. New or error data asks for
                        // confirmation, and agreeing stops the loop with skipToSettings set.
                        // Declining leaves the loop running and falls through to the bar library
                        // steps. A different geometry or different parameters status reports a
                        // critical error and stops the loop.
                        if (!(rexext.Revit.Parameters.LoadFromHost(el)))
                        {
                            if (rexext.GetExtensionData().Status == REXExtensionData.OperationStatus.OperationStatusNewExtension ||
                                rexext.GetExtensionData().Status == REXExtensionData.OperationStatus.OperationStatusErrorData)
                            {
                                if (canContinue)
                                {
                                    canContinue = rexext.ConfirmNewerData();
                                }

                                if (canContinue)
                                {
                                    skipToSettings = true;
                                    break;
                                }
                            }
                            if (rexext.GetExtensionData().Status == REXExtensionData.OperationStatus.OperationStatusDiffrentGeometry)
                            {
                                rexext.ReportError(Texts.ErrorCheckGeom(), REXErrorLevel.REXErrorLevel_Critical);
                                skipToSettings = true;
                                break;
                            }
                            if (rexext.GetExtensionData().Status == REXExtensionData.OperationStatus.OperationStatusDiffrentParams)
                            {
                                rexext.ReportError(Texts.ErrorCheckReinf(), REXErrorLevel.REXErrorLevel_Critical);
                                skipToSettings = true;
                                break;
                            }

                        }


                        // Not extended selects the default bar library; extended with a section
                        // name selects that library and initializes it; extended with an empty
                        // name leaves the current library unchanged.
                        if (!rexext.GetExtensionData().IsExtended())
                        {
                            BarCatalog.SelectDefaultBarLibrary();
                        }
                        else if (rexext.GetExtensionData().SectionName.Length > 0)
                        {
                            BarCatalog.SelectBarLibrary(rexext.GetExtensionData().SectionName);
                            BarCatalog.Initialize(false);
                        }

                        // Data from RSA or SOLRADEX that has secondary reinforcement enabled
                        // switches the extension to an arbitrary layout.
                        if ((rexext.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.RSA) ||
                            rexext.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.SOLRADEX)
                        {
                            if (rexext.GetExtensionData().SecondaryReinf.IsEnabled())
                            {
                                rexext.SetHasArbitraryLayout(true);
                            }
                        }

                        if (loadLastSelected)
                        {
                            OnSetDialogs();
                        }
                    }
                }

                if (!skipToSettings)
                {
                    if (rexext.GetExtensionData().LoadedRegionalSettings != null)
                    {
                        // Stored regional settings win over the current ones, and their culture
                        // name is later written to RobotSettings.CultureInfoName.
                        useresettings_culturename = rexext.GetExtensionData().LoadedRegionalSettings.Selected.Name;
                        if (canContinue)
                        {
                            // Outside Robot and RCad, a culture mismatch (for example stored
                            // "en-US" against current "fr-FR") asks the user; answering No marks
                            // creation as failed and ends OnCreate.
                            if (rexext.ExtensionContext.Control.RunContext != "Robot" &&
                                rexext.ExtensionContext.Control.RunContext != "RCad" &&
                                useresettings_culturename != rexext.System.RegionalSettings.RegionalSettingsBase.Selected.Name)
                            {
                                if (System.Windows.Forms.MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(),
                                                                         Texts.MsgRegionalSettingsDiffer(),
                                                                         Texts.RexModuleDescription(), MessageBoxButtons.YesNo) == DialogResult.No)
                                {
                                    rexext.SetCreateFail();
                                    return;
                                }
                            }
                        }
                    }
                    else
                    {
                        useresettings_culturename = rexext.System.RegionalSettings.RegionalSettingsBase.Selected.Name;
                    }

                    // Only the first selector entry is checked. A tapered family is reported as a
                    // critical error, and no parameter states are applied.
                    if (IsTaperedFamily())
                    {
                        rexext.ReportError(Texts.ErrorGeomTapered(), REXErrorLevel.REXErrorLevel_Critical);
                    }
                    else if (rexext.ExtensionContext.Control.RunContext == "Robot")
                    {
                        // Robot context applies the collected states without asking, while other
                        // contexts use ApplyParameterStates.
                        ApplyParameterStatesWithoutConfirm(parameterStates);
                    }
                    else
                    {
                        ApplyParameterStates(parameterStates);
                    }
                }
            }

            if (rexext.ExtensionContext.Control.RunContext == "Robot" || rexext.ExtensionContext.Control.RunContext == "RCad")
            {
                // The settings are read from the context, updated here, and written back to the
                // same context, so any values not set below keep what was read.
                RobotSettings = new RobotReinfSettings();

                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;
                // HasReinfObject from the stored data also forces IsReinfObject to true, even when
                // ExistingRebars is empty.
                bool useLegacyLoad = (ThisExtension as ColumnReinforcement.Calculation.ColumnReinforcementExtension).GetExtensionData().HasReinfObject;
                RobotSettings.Read(ref context);
                {
                    RobotSettings.REXdiams = GetRebarDiameters();
                    // Bar and stirrup family ids are recomputed only when secondary reinforcement
                    // is enabled, or when added bars are enabled with at least one bar; otherwise
                    // the ids read from the context are kept.
                    if (rexext.GetExtensionData().SecondaryReinf.IsEnabled() || (rexext.GetExtensionData().AddedBars.IsEnabled() && (rexext.GetExtensionData().AddedBars.Bars().Count > 0)))
                    {

                        RobotSettings.RstBarRebarBarFamilyId = CollectNonParallelBarTypeIds(RobotSettings.BarFuncDesc); 
                        RobotSettings.RstStirRebarBarFamilyId = CollectParallelBarTypeIds(RobotSettings.StirFuncDesc); 

                    }
                    RobotSettings.BarDbName = rexext.GetExtensionData().SectionName;
                    RobotSettings.ShapeDbName = rexext.GetExtensionData().SourceName;
                    RobotSettings.ReinfCode = rexext.GetExtensionData().MaterialName;
                    RobotSettings.CultureInfoName = useresettings_culturename;

                    if (ExistingRebars.Count > 0 || useLegacyLoad==true)
                    {
                        RobotSettings.IsReinfObject = true;
                    }
                    else
                    {
                        RobotSettings.IsReinfObject = false;
                    }

                    RobotSettings.Write(ref context);
                }
            }

            return;
        }

       

        /// <summary>
        /// Checks the family of the first selector entry; it returns false when no family is found,
        /// and the cast throws if the family is not a REXFamilyType_ParamSection.
        /// </summary>
        private bool IsTaperedFamily()
        {
            var converter = BarCatalog.GetFamilyConverter();
            var family = converter.GetFamily(ColumnModel.GetFamilyInstance(0),REX.ContentGenerator.Families.ECategoryType.Structural_Column);
            if (family == null)
                return false;
                
            return ((REX.ContentGenerator.Families.REXFamilyType_ParamSection)family).Parameters.Tapered;


        }

        /// <summary>
        /// Returns false and reports a Stop-level error when loading failed or EnsureGeometryValid
        /// rejects the data. On success it reselects the bar library for extended data, then
        /// updates geometry before validating state, section and layout, because validation depends
        /// on the updated geometry.
        /// </summary>
        public virtual bool OnDataLoaded(bool loaded)
        {
            var rexext = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)(ThisExtension);

            if (loaded && EnsureGeometryValid(rexext.GetExtensionData()))
            {
                if (rexext.GetExtensionData().IsExtended())
                {
                    BarCatalog.SelectBarLibrary(rexext.GetExtensionData().SectionName);
                    BarCatalog.Initialize(false);
                }

                rexext.GetExtensionData().Geometry.Update();
                rexext.GetExtensionData().StateBlock.Validate();
                rexext.GetExtensionData().SectionParams.Validate();
                rexext.GetExtensionData().BarLayout.Validate();

                if (rexext.GetExtensionData().IsExtended())
                {
                    OnSetDialogs();
                }
                rexext.SetReinfAreasLayout(true);
                if (rexext.GetExtensionData().SourceProgram != eSourceProgram.RST)
                {
                    // Result rows are cleared before the tables are reloaded with the localized
                    // bar and stirrup labels, so that old rows are not kept alongside the new
                    // ones.
                    if (rexext.GetExtensionData().SecondaryReinf.IsEnabled())
                    {
                        rexext.GetExtensionData().ResultSet.Rows.Clear();
                        rexext.GetExtensionData().LoadResultsTables(Texts.StandardBar(), Texts.StirrupTie());
                        rexext.SetHasArbitraryLayout(true);
                        rexext.ToggleArbitraryLayout(rexext.HasArbitraryLayout());
                    }
                    // With no added bars and no added stirrups, the added-bars option is disabled
                    // and the area reinforcement is marked as cleared.
                    if (rexext.GetExtensionData().AddedBars.Bars().Count == 0 && rexext.GetExtensionData().AddedBars.Stirrups().Count == 0)
                    {
                        rexext.GetExtensionData().AddedBars.SetEnabled(false);
                        rexext.GetExtensionData().AreaReinforcementCleared = true;
                    }
                    
                    ForceExport = true;
                }

                return true;
            }

            rexext.ReportError(Texts.ErrorLoadFilesData(), REXErrorLevel.REXErrorLevel_Stop);
            return false;
        }

        /// <summary>
        /// Rebuilds the rebar model from the current extension data; OnCreate and OnDataLoaded both
        /// call this after data changes.
        /// </summary>
        public virtual void OnSetDialogs()
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension rexext = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            RefreshRebarModel(rexext.GetExtensionData());
        }

        /// <summary>
        /// Fills the combo box with cover type names only when the selector has at least one cover
        /// type; otherwise it returns false and leaves the existing items as they are.
        /// </summary>
        public bool PopulateCoverTypes(ComboBox a)
        {
            if ((ColumnModel.GetCoverTypes() != null) && ((ColumnModel.GetCoverTypes()).Count > 0))
            {

                a.Items.Clear();

                foreach (Autodesk.Revit.DB.Structure.RebarCoverType coverType in ColumnModel.GetCoverTypes())
                {
                    a.Items.Add(((Autodesk.Revit.DB.Element)coverType).Name);
                }
                return true;
            }
            return false;
        }

    }
}
