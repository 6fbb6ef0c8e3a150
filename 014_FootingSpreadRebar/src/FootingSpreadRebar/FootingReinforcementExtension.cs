/*
 * Drives a spread-footing reinforcement extension inside Revit, backed by a RebarDataSource
 * attached to an ElementContext of footing elements. The constructor gathers the active document,
 * its rebar elements and the current selection, and wires the controller to the element context.
 * OnCreate clears the rebar lists and, in the "Robot" run context, may pick one foundation by id
 * or only verify the column position. It then loads stored parameters for each footing, resolves
 * the bar database and regional settings, and writes RobotReinfSettings for "Robot" or "RCad".
 * OnDataLoaded syncs geometry and refreshes the data groups, and OnSetDialogs refreshes the
 * footing context from the loaded data.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using doc = Autodesk.Revit.DB;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;

using Autodesk.REX.Common;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit;
using REX.Common.Revit.Geometry;
using static REX.Common.REXParameter;
using REX.DReinfFootingSpread;
using res = REX.DReinfFootingSpread.Resources.Strings;


using FootingReinforcement;
using RexExtensions;
namespace FootingSpreadRebar
{
    internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        /// <summary>
        /// Holds the footing elements being reinforced; the constructor builds it as a FLOOR source
        /// and attaches it to Controller, and both type properties read their sections from it.
        /// </summary>
        protected ElementContext ElementCounter;

        /// <summary>
        /// Bar and shape database source; OnCreate and OnDataLoaded point it at the stored bar
        /// database and reset its data.
        /// </summary>
        protected RebarDataSource Controller;

        protected bool ShowProgress;

        protected int Mode;

        protected Autodesk.Revit.DB.Document RevitDocument;

        /// <summary>
        /// Every Rebar element in the active document when the extension is built; rebarEnumerator
        /// walks this list.
        /// </summary>
        IList<Element> FilteredElements;

        REX.Common.Robot.RobotReinfSettings reinfSettings;

        bool hasSelection;

        bool isDataChanged;

        /// <summary>
        /// Filled by ReadRobotSettings in OnCreate; a single-foundation selection is attempted only
        /// when it is true.
        /// </summary>
        bool isImportMode;

        /// <summary>
        /// Also filled by ReadRobotSettings; only the first id is compared against foundation
        /// element ids.
        /// </summary>
        List<int> elementIds;

        /// <summary>
        /// VerifyColumnPosition reports a wrong column position only while this is null.
        /// </summary>
        bsf.RCFoot RobotFoot;

        /// <summary>
        /// Cleared at the start of OnCreate; a non-empty PrimaryRebars marks the Robot settings as
        /// a reinforcement object.
        /// </summary>
        List<Rebar> PrimaryRebars;
        List<Rebar> CollectedRebars;
        List<Rebar> ExtraRebars;

        IEnumerator rebarEnumerator;

        /// <summary>
        /// Starts as the user's Revit selection; in Robot import mode it is replaced by a set
        /// holding only the matched foundation.
        /// </summary>
        ElementSet SelectedElements;

        ExternalCommandData commandData;

        ExtensionHost extensionHost;

        public FootingReinforcementExtension( REXExtension Extension )
            : base( Extension )
        {
            // Command data supplies the active UI document used for filtering, selection and the
            // document reference below.
            commandData = Extension.Revit.CommandData();

            // Filtering by the Rebar type collects every existing bar, not only those on the
            // selected footings.
            FilteredElements = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements( commandData.Application.ActiveUIDocument.Document, new Type[] { typeof( Rebar ) } );
            rebarEnumerator = FilteredElements.GetEnumerator();
            SelectedElements = commandData.Application.ActiveUIDocument.Selection.Elements;

            RevitDocument = commandData.Application.ActiveUIDocument.Document;

            PrimaryRebars = new List<Rebar>();
            CollectedRebars = new List<Rebar>();
            ExtraRebars = new List<Rebar>();

            Controller = new RebarDataSource( Extension );

            // The element context is created before Controller.AttachElements so the controller
            // reads footings from this same instance.
            ElementCounter = new ElementContext( Extension, ModelSourceKind.FLOOR );
            Controller.AttachElements( ElementCounter );

            // Kept as the typed host so message boxes can be parented to its window.
            extensionHost = (ExtensionHost)Extension;

            ShowProgress = true;
        }

        public virtual TypeFooting OnTypeFooting
        {
            get
            {
                // Classifies the footing from the two footing cuts C and D together.
                ParamSection sectionC = ElementCounter.GetParamSection(REXSectionTypeCut.cutC);
                ParamSection sectionD = ElementCounter.GetParamSection(REXSectionTypeCut.cutD);

                if ((sectionC.type == REXSectionType.SECTION_T) || (sectionC.type == REXSectionType.SECTION_I) ||
                    (sectionD.type == REXSectionType.SECTION_T) || (sectionD.type == REXSectionType.SECTION_I))
                    return TypeFooting.T_SECTION;
                // Rectangle needs both cuts rectangular; for example C rectangular and D
                // trapezoidal falls through to TRAPEZOID.
                if ((sectionC.type == REXSectionType.RECTANGULAR) && (sectionD.type == REXSectionType.RECTANGULAR))
                    return TypeFooting.RECTANGLE;
                if (sectionC.type == REXSectionType.TRAPEZOIDAL || sectionD.type == REXSectionType.TRAPEZOIDAL)
                    return TypeFooting.TRAPEZOID;

                // Any other mix, such as one circular cut with one rectangular cut, yields NULL.
                return TypeFooting.NULL;
            }
        }

        public virtual TypeColumn OnTypeColumn
        {
            get
            {
                // Only the first column in the element context is inspected, at index 0 and cut A.
                ColumnSectionProvider column = ElementCounter.First();
                ParamSection section = column.GetParamSection(0, REXSectionTypeCut.cutA);
                switch (section.type)
                {
                    case REXSectionType.NULL: return TypeColumn.NULL;
                    case REXSectionType.CIRCULAR: return TypeColumn.CIRCLE;
                    case REXSectionType.RECTANGULAR: return TypeColumn.RECTANGLE;
                    // Every section type not listed, such as a T section, maps to OTHER.
                    default: return TypeColumn.OTHER;
                }
            }
        }

        private void VerifyColumnPosition()
        {
            ExtensionHost p0 = (ExtensionHost)ThisExtension;
            // The error dialog is turned off because this method shows its own message box before
            // recording the error.
            p0.ExtensionContext.Control.ShowErrorsDialog = false;

            bool check = ValidateSelectedElements();

            if (check)
            {
                DataGeometry dataGeometry = BuildFootingGeometry();
                double Hadd = dataGeometry.Hadd;
                // A circular column is given by its radius; doubling it gives a diameter used for
                // both plan sizes.
                double D = dataGeometry.Rad * 2;
                double ang = dataGeometry.Ang;

                double B_column = 0;
                double L_column = 0;

                if (D != 0)
                {
                    B_column = D;
                    L_column = D;
                }

                // Rectangular column sizes are used only when no diameter was found.
                if (B_column == 0)
                    B_column = dataGeometry.B_Column;
                if (L_column == 0)
                    L_column = dataGeometry.L_Column;

                // L_shift minus L_shift_column reduces to 0.5*L_Top - 0.5*L_column - Xc, so the
                // column is centred on the top block when Xc equals half their difference; for
                // example L_Top 1.2 and L_column 0.4 need Xc of 0.4 within 0.001.
                double L_shift = dataGeometry.L_Bottom - dataGeometry.Xt - L_column - dataGeometry.Xc + 0.5 * dataGeometry.L_Top;
                double B_shift = dataGeometry.B_Bottom - dataGeometry.Yt - B_column - dataGeometry.Yc + 0.5 * dataGeometry.B_Top;
                double L_shift_column = dataGeometry.L_Bottom - dataGeometry.Xt - L_column + 0.5 * L_column;
                double B_shift_column = dataGeometry.B_Bottom - dataGeometry.Yt - B_column + 0.5 * B_column;

                // The check only applies when Hadd is nonzero and a column exists.
                if ((Math.Abs(Hadd) > 0.001) && (dataGeometry.typeColumn != TypeColumn.NULL))
                {
                    // An error needs both directions off by more than 0.001; a column off in only
                    // one direction passes.
                    if ((Math.Abs(L_shift - L_shift_column) > 0.001) && (Math.Abs(B_shift - B_shift_column) > 0.001))
                    {

                        if (RobotFoot == null)
                        {
                            // WRONG COLUMN POSITION
                            MessageBox.Show(extensionHost.GetWindowForParent(), res.Texts.ErrorElementText() + Console.Out.NewLine + res.Texts.ErrorElementSpanText(), res.Texts.ModuleDescriptionText(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            // Recording the error under this key ends verification without
                            // creating anything.
                            p0.System.SystemBase.Errors.AddError("WrongColumnPosition", "Wrong column position on the foot", null);
                            return;
                        }
                    }
                }

                return;
            }
            // When the selection fails validation, an entry with empty texts is added to the error
            // list.
            p0.System.SystemBase.Errors.AddError("", "", null);
        }

        public virtual void OnCreate()
        {
            // Once the newer-data prompt returns false, it is not shown again and later failures
            // no longer set skipElements.
            bool betweenMessage = true;
            // When set, parameter loading stops and the parameter states are not applied, but the
            // Robot settings are still written.
            bool skipElements = false;
            // Stays empty unless the footing block runs; it becomes the culture name in the Robot
            // settings.
            string RegionalSettings = "";
            ExtensionHost p0 = (ExtensionHost)ThisExtension;

            // Clearing first keeps bars from an earlier create call out of this run.
            ExtraRebars.Clear();
            PrimaryRebars.Clear();
            CollectedRebars.Clear();

            // A source program that is still unset is treated as RST, so later branches comparing
            // against RSA, SOLRADEX or RST always see a definite value.
            if (p0.GetData().SourceProgram == eSourceProgram.NULL)
                p0.GetData().SourceProgram = eSourceProgram.RST;

            // True only when the Robot import path matched a foundation; OnSetDialogs then runs
            // for each footing that loads this extension.
            bool selectedColumn = false;

            // TO CHECK WHETHER PROGRAM HAS BEEN STARTED IN ROBOT
            if (p0.ExtensionContext.Control.RunContext == "Robot")
            {
                bool robotChecks,
                    robotActive,
                    robotObjectSelected,
                    robotOption;
                // Also fills the isImportMode and elementIds fields that the selection step below
                // depends on.
                robotChecks = ReadRobotSettings(out robotActive, out robotObjectSelected, out robotOption, out isImportMode, out elementIds);
                if ((robotChecks) && (isImportMode))
                    try
                    {
                        SelectedElements = new Autodesk.Revit.DB.ElementSet();

                        // Only structural foundations are searched, comparing each integer id with
                        // the first Robot element id.
                        IList<Element> elements = REX.Common.Revit.Geometry.REXGeomUtility.FilterElements(commandData.Application.ActiveUIDocument.Document, new BuiltInCategory[] { BuiltInCategory.OST_StructuralFoundation });
                        IEnumerator elems = elements.GetEnumerator();
                        while (elems.MoveNext())
                        {
                            Autodesk.Revit.DB.Element el = elems.Current as Autodesk.Revit.DB.Element;
                            if (el != null)
                            {
                                if (el.Id.IntegerValue == elementIds[0])
                                {
                                    // Load count, controller and element context are reset so that
                                    // only the matched foundation remains.
                                    p0.GetData().LoadCount = 0;
                                    Controller.Reset();
                                    ElementCounter.Clear();
                                    SelectedElements.Insert(el);
                                    ElementCounter.AddComponent(el);
                                    // AddComponent can leave the context empty, in which case
                                    // selectedColumn stays false.
                                    if (ElementCounter.Count() <= 0)
                                    {
                                        break;
                                    }
                                    else
                                    {
                                        selectedColumn = true;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // Any failure while selecting is handled like newer stored data: the user
                        // is asked, and a true answer skips the footings.
                        if (betweenMessage)
                            betweenMessage = p0.ConfirmNewerDataLoad();
                        if (betweenMessage)
                            skipElements = true;
                    }
                // messge since nothing selected on the Robot, verify selection command to end create event
                if (!skipElements && p0.ExtensionContext.Control.VerifySelection)
                {
                    // With VerifySelection set, only the column check runs and OnCreate returns
                    // before loading data or writing Robot settings.
                    VerifyColumnPosition();
                    return;
                }
                // else proceed with foundation creation
            }

                // CHECK IF ANY FOUNDATION IS IN THE model
                if( !skipElements && ValidateSelectedElements() )
                {
                    // Snapshots each footing's parameter state before loading, so the states can
                    // be applied back at the end.
                    ParameterState[] data = new ParameterState[ElementCounter.Count()];
                    for (int i = 0; i < ElementCounter.Count(); i++)
                    {
                        Element element = ElementCounter.GetElement(i);
                        data[i] = p0.Revit.Parameters.State(element);
                        List<Element> extensions = new List<Element>();
                        // Only footings whose stored extension ids include this extension's name
                        // get host data loaded.
                        List<string> names = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref extensions);
                        if (names.Contains(ThisApplication.Context2.Extension.Name))
                        {
                            // The status checks run only when loading from the host fails; the bar
                            // database steps after them run for every matching footing.
                            if (!p0.Revit.Parameters.LoadFromHost(element))
                                if ((p0.GetData().Status == REXExtensionData.OperationStatus.OperationStatusNewExtension) ||
                                    (p0.GetData().Status == REXExtensionData.OperationStatus.OperationStatusErrorData))
                                {
                                    if (betweenMessage)
                                        betweenMessage = p0.ConfirmNewerDataLoad();
                                    if (betweenMessage)
                                    {
                                        skipElements = true;
                                        break;
                                    }

                                }
                                else if (p0.GetData().Status == REXExtensionData.OperationStatus.OperationStatusDiffrentGeometry)
                                {
                                    // A geometry mismatch reports an error and stops the loop.
                                    p0.ReportError(res.Texts.ErrorCheckGeomText(), Autodesk.REX.Common.REXErrorLevel.Error);
                                    skipElements = true;
                                    break;
                                }
                                else if (p0.GetData().Status == REXExtensionData.OperationStatus.OperationStatusDiffrentParams)
                                {
                                    // A reinforcement parameter mismatch is handled the same way.
                                    p0.ReportError(res.Texts.ErrorCheckReinfText(), Autodesk.REX.Common.REXErrorLevel.Error);
                                    skipElements = true;
                                    break;
                                }

                            // Without a stored bar database the databases are reset; with one, a
                            // non-empty name is set and the data reset.
                            if (!p0.GetData().HasBarDatabase())
                            {
                                ((IDirectoryProvider)Controller).ResetDatabases();
                            }
                            else if (p0.GetData().BarDatabaseName.Length > 0)
                            {
                                Controller.SetBarDatabase(p0.GetData().BarDatabaseName);
                                Controller.ResetData(false);
                            }


                            // Data from RSA or SOLRADEX with secondary bars enabled switches bar
                            // selection to automatic.
                            if ((p0.GetData().SourceProgram == eSourceProgram.RSA) ||
                                (p0.GetData().SourceProgram == eSourceProgram.SOLRADEX))
                            {
                                if (p0.GetData().SecondaryBars.DataEnabled())
                                {
                                    p0.SetBarsAuto(true);
                                }
                            }
                            if (selectedColumn)
                                OnSetDialogs();
                        }
                    }

                    if (!skipElements)
                    {
                        // Stored regional settings that differ from the current ones trigger a
                        // Yes/No prompt only outside "Robot" and "RCad"; No fails the create and
                        // skips writing the Robot settings.
                        if (p0.GetData().LoadedRegionalSettings != null)
                        {
                            RegionalSettings = p0.GetData().LoadedRegionalSettings.Selected.Name;
                            if ((betweenMessage) &&
                                (p0.ExtensionContext.Control.RunContext != "Robot") && (p0.ExtensionContext.Control.RunContext != "RCad"))
                                if (RegionalSettings != ((IREXRegionalSettings)p0.System.RegionalSettings.RegionalSettingsBase).Selected.Name)
                                {
                                    if (MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(), res.Texts.RegionalSettingsChanged2Text(),
                                                res.Texts.ModuleDescriptionText(), MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.No)
                                    {
                                        p0.SetCreateFail();
                                        return;
                                    }
                                }
                        }
                        else
                        {
                            RegionalSettings = ((IREXRegionalSettings)p0.System.RegionalSettings.RegionalSettingsBase).Selected.Name;
                        }

                        // The same snapshot is passed on: updated under "Robot", applied back
                        // otherwise.
                        if (p0.ExtensionContext.Control.RunContext == "Robot")
                            UpdateParameterStates(data);
                        else
                            ApplyParameterStates(data);
                    }
                }

                // GENERATE ROBOT SETTINGS EVEN THERE ARE NO FOUNDATION
                if ((p0.ExtensionContext.Control.RunContext == "Robot") || (p0.ExtensionContext.Control.RunContext == "RCad"))
                {
                    reinfSettings = new REX.Common.Robot.RobotReinfSettings();

                    REXContext context = ThisExtension.ThisApplication.Context2;

                    bool pinSupports = p0.GetData().PinSupports;

                    // Reading first keeps existing context values; the fields set below override
                    // them before Write stores them back.
                    reinfSettings.Read(ref context);

                    reinfSettings.REXdiams = GetBarDiameters();

                    // Bar type ids are built only when secondary bars are enabled or bar sets have
                    // link items.
                    if (p0.GetData().SecondaryBars.DataEnabled() || (p0.GetData().BarSets.DataEnabled() && p0.GetData().BarSets.LinkItems().Count > 0))
                    {
                        reinfSettings.RstBarRebarBarFamilyId = BuildBarTypeIds(reinfSettings.BarFuncDesc);
                        reinfSettings.RstStirRebarBarFamilyId = BuildExtraBarTypeIds(reinfSettings.StirFuncDesc);
                    }

                    reinfSettings.BarDbName = p0.GetData().BarDatabaseName;
                    reinfSettings.ShapeDbName = p0.GetData().ShapeDatabaseName;
                    reinfSettings.ReinfCode = p0.GetData().DesignCode;
                    reinfSettings.CultureInfoName = RegionalSettings;
                    // Pinned supports alone also mark the settings as a reinforcement object.
                    if ((PrimaryRebars.Count > 0) || (pinSupports))
                        reinfSettings.IsReinfObject = true;
                    else
                        reinfSettings.IsReinfObject = false;

                    reinfSettings.Write(ref context);
                }
        }

        public virtual bool OnDataLoaded( bool onCreate )
        {
            ExtensionHost dReinfFootingSpread = (ExtensionHost)ThisExtension;

            // Succeeds only during create with successful geometry sync; otherwise a fatal error
            // is reported and false returned.
            if (onCreate && SyncGeometryData(dReinfFootingSpread.GetData()))
            {
                if (dReinfFootingSpread.GetData().HasBarDatabase())
                {
                    // The bar database is set before the refresh below so the groups see its bars.
                    Controller.SetBarDatabase(dReinfFootingSpread.GetData().BarDatabaseName);
                    Controller.ResetData(false);
                }

                dReinfFootingSpread.GetData().GeometryLink.Refresh();
                dReinfFootingSpread.GetData().TopBars.Refresh();
                dReinfFootingSpread.GetData().Spacing.Refresh();
                dReinfFootingSpread.GetData().Stirrups.Refresh();
                dReinfFootingSpread.GetData().BottomBars.Refresh();

                // Dialog data is refreshed only when a bar database is present.
                if (dReinfFootingSpread.GetData().HasBarDatabase())
                    OnSetDialogs();

                // LOAD ADDITIONAL INFO
                if (dReinfFootingSpread.GetData().SourceProgram != eSourceProgram.RST)
                {
                    if (dReinfFootingSpread.GetData().SecondaryBars.DataEnabled())
                    {
                        // For sources other than RST the bar entries are rebuilt from scratch,
                        // then automatic bar settings reapplied.
                        dReinfFootingSpread.GetData().Entries.Items.Clear();
                        dReinfFootingSpread.GetData().PopulateBarEntries(res.Texts.StandardBarText( ), res.Texts.StirrupTieText( ));
                        dReinfFootingSpread.SetBarsAuto(true);
                        dReinfFootingSpread.ApplyBarSettings(dReinfFootingSpread.GetBarSettings());
                    }

                    // With neither link nor anchor items, bar sets are disabled and manual
                    // override is turned on.
                    if ((dReinfFootingSpread.GetData().BarSets.LinkItems().Count == 0) && (dReinfFootingSpread.GetData().BarSets.AnchorItems().Count == 0))
                    {
                        dReinfFootingSpread.GetData().BarSets.SetDataEnabled(false);
                        dReinfFootingSpread.GetData().IsManualOverride = true;
                    }

                    // Marks the data as changed whenever the source is not RST.
                    isDataChanged = true;
                }

                return true;
            }

            dReinfFootingSpread.ReportError(res.Texts.ErrorLoadFilesDataText(), Autodesk.REX.Common.REXErrorLevel.Fatal);
            return false;
        }

        public virtual void OnSetDialogs()
        {
            ExtensionHost data = (ExtensionHost)ThisExtension;

            // Pushes the extension's current data into the footing context.
            RefreshFootingContext(data.GetData());
        }
    }
}
