/*
 * Prepares a beam-reinforcement extension from a Revit session. It collects the document's rebar
 * and selection, and links the bar lookup and the geometry builder to one shared host collection.
 * OnCreate then loads stored parameters from the selected hosts and checks regional settings and
 * beam rotation. When launched from Robot or RCad, it also writes reinforcement settings back to
 * the context. OnDataLoaded prepares messages and switches off features that imported data cannot
 * drive. OnCreate and OnDataLoaded both end in OnSetDialogs, which pushes the beam data into the
 * dialogs.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections;  
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.Attributes;
using REX.Common;
using REX.Common.Revit;
using REX.Common.Revit.Geometry;
using REX.Common.Robot;


namespace BeamDetailing
{
    /// <summary>
    /// Class operating reinforcement of host objects. Find in database or create reinforcement elements.
    /// </summary>
    partial class RebarBeamExtension : REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        #region Definice konstant pro porovnání reálných čísel
        /// <summary>
        /// Konstanta pro porovnání reálných čísel
        /// <para>Constant for the comparison of real numbers</para>
        /// </summary>
        private const double AngleTolerance = 1e-5;
        /// <summary>
        /// Konstanta pro porovnání reálných čísel
        /// <para>Constant for the comparison of real numbers</para>
        /// </summary>
        private const double DistanceTolerance = 0.0001;
        #endregion

        #region Deklarace promnných - objekty pro uživatelské rozhraní a odkazy
        /// <summary>
        /// Třída pro uživatelské rozhraní
        /// <para>UI class</para>
        /// </summary>
        protected ReinforcementSources.BarTypeLookup BarLookup;

        /// <summary>
        /// Třída pro uživatelské rozhraní odkazů
        /// <para>UI class of references</para>
        /// </summary>
        protected ShapeSources.ModelDocumentContext GeometryBuilder;
        #endregion

        #region Deklarace promnných - seznamy vybraných elementů a odkazů
        /// <summary>
        /// Seznam vybraných hostitelských objektů
        /// <para>List of selected host objects</para>
        /// </summary>
        protected HostSets.BeamSourceService BarCollection;

        /// <summary>
        /// Seznam vybraných hostitelských objektů
        /// <para>List of selected host objects</para>
        /// </summary>
        protected HostSets.BeamSourceService ElementSource;
        #endregion

        #region Deklarace proměnných -  kontrola vykreslení stíráků
        /// <summary>
        /// Příznak zda se mají nově vykreslit stírky
        /// <para>A flag whether the shear elements should be redrawn</para>
        /// </summary>
        protected bool ShowProgress;

        /// <summary>
        /// Holds a count that none of the methods here read or write.
        /// </summary>
        protected int ReinforcementCount;

        /// <summary>
        /// Dokument ve kterém je vyztužená výztuž
        /// <para>A document in which is armored reinforcement</para>
        /// </summary>
        protected Document ActiveDocument;
        #endregion

        #region Private variables

        /// <summary>
        /// MainRebars drives the IsReinfObject flag written for Robot and RCad, and OnCreate
        /// empties it at the start.
        /// </summary>
        private System.Collections.Generic.List<Rebar> MainRebars;
        private System.Collections.Generic.List<Rebar> ProcessedRebars;
        private System.Collections.Generic.List<Rebar> transverseRebars;
        private System.Collections.Generic.List<Element> ElementsToProcess;
        /// <summary>
        /// Walks RebarElements, the list of all Rebar elements collected once when the object is
        /// built.
        /// </summary>
        private IEnumerator RebarEnumerator;
        /// <summary>
        /// Starts as the current Revit selection, and the Robot path replaces it with a set holding
        /// only the matched beam.
        /// </summary>
        private ElementSet SelectedElements;
        private ExternalCommandData CommandData;
        private RobotReinfSettings ReinfSettings;
        /// <summary>
        /// Set to false in the constructor, and no other code here changes it.
        /// </summary>
        private bool IsSettingsLoaded;
        private bool HasLoadedData;
        /// <summary>
        /// Filled by ReadRobotSettings through an out argument; only when it is true is the
        /// Robot-supplied element id searched for.
        /// </summary>
        private bool IsRobotSelection;
        /// <summary>
        /// No code here reads or writes this flag.
        /// </summary>
        private bool HasPendingChanges;
        /// <summary>
        /// Set in OnDataLoaded when the beam data comes from a program other than RST.
        /// </summary>
        private bool IsSourceImported;
        /// <summary>
        /// Ids passed in by Robot; only the first entry is matched against structural framing
        /// elements.
        /// </summary>
        private List<int> SelectedRebarIds;
        private IList<Element> RebarElements;

        private bbm.RCBeam currentBeam;

        #endregion

        #region Constructor

        /// <summary>
        /// Takes every document reference from the active UI document through CommandData, so this
        /// object has to be built while a document is open.
        /// </summary>
        public RebarBeamExtension(REXExtension Extension)
            : base(Extension)
        {
            CommandData = Extension.Revit.CommandData();
            // Collects every Rebar element in the document once, so the enumerator below walks
            // this snapshot and not later changes.
            RebarElements = REXGeomUtility.FilterElements(CommandData.Application.ActiveUIDocument.Document, new Type[] { typeof(Rebar) });
            RebarEnumerator = RebarElements.GetEnumerator();
            SelectedElements = CommandData.Application.ActiveUIDocument.Selection.Elements;
            ActiveDocument = CommandData.Application.ActiveUIDocument.Document;
            //seznam existujících tvarových armovacích elementů popisujících průřez
            MainRebars = new System.Collections.Generic.List<Rebar>();
            //seznam existujících tvarových armovacích elementů popisujících podélnou výztuž
            ProcessedRebars = new System.Collections.Generic.List<Rebar>();
            //seznam existujících tvarových armovacích elementů popisujících příčnou výztuž
            transverseRebars = new System.Collections.Generic.List<Rebar>();
            ElementsToProcess = new System.Collections.Generic.List<Element>();


            #region Vytvoření instancí uživatelského rozhraní a obecné proměnné
            // BarLookup and GeometryBuilder are both attached to BarCollection below, so anything
            // added to BarCollection is shared with them, while ElementSource is a separate
            // collection kept in step by hand.
            BarLookup = new ReinforcementSources.BarTypeLookup(Extension);
            GeometryBuilder = new ShapeSources.ModelDocumentContext(Extension);

            BarCollection = new HostSets.BeamSourceService(Extension, SourceModes.RebarSourceMode.Host);
            ElementSource = new HostSets.BeamSourceService(Extension, SourceModes.RebarSourceMode.Host);

            //nastavení UI pro výběr oblastí
            BarLookup.AttachSelection(BarCollection);
            //nastavení uživatelského rozhraní pro zazávani odkazu pomocí myši. sledování myši pro odkazy
            GeometryBuilder.AttachSource(BarCollection);


            #endregion
            // Marks settings as not yet read, and ShowProgress starts true so the first pass
            // creates the shape elements.
            IsSettingsLoaded = false;
            //první procházení datové oblasti, první create tvarových armovacích prvků
            ShowProgress = true;
        }

        /// <summary>
        /// Used by the Robot verification path just before OnCreate returns: it turns off the
        /// automatic error dialog, and then, when CheckRebarExistence fails, records an error entry
        /// with empty texts in the system error list.
        /// </summary>
        private void ShowVerificationErrors()
        {
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            extension.ExtensionContext.Control.ShowErrorsDialog = false;
            if (!CheckRebarExistence())
            {
                extension.System.SystemBase.Errors.AddError("", "", null);
            }
        }

        #endregion

        #region REXExtensionObject Members

        /// <summary>
        /// Runs in a fixed order: reset lists, load the Robot selection, load stored host
        /// parameters, check regional settings and beam rotation, then export settings for Robot or
        /// RCad. An early return skips every later step, including the export.
        /// </summary>
        public virtual void OnCreate()  
        {
            // promptUser stays true until the user declines ConfirmNewerDataLoad once; after that,
            // later load failures neither prompt again nor set skipToExport.
            bool promptUser = true;
            string regionalSettingsName = "";
            bool hostFound = false;
            bool skipToExport = false;
            
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;

            #region Výzo na uživatelské rozhraní a inicializace proměnných
            // Clearing the lists first stops a repeated OnCreate from adding to results from an
            // earlier run.
            transverseRebars.Clear();
            MainRebars.Clear();
            ProcessedRebars.Clear();
            ElementsToProcess.Clear();

            // RST is the default source, and OnDataLoaded treats any other source as imported
            // data.
            if (extension.GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.NotSet)
            {
                extension.GetBeamData().SourceProgram = REX.DReinfBeam.eSourceProgram.RST;
            }
            #endregion

            #region Spouštění z Roboru - načtení Host Objekt

            if ((extension).ExtensionContext.Control.RunContext == "Robot")
            {
                bool settingsRead = false;

                bool robotFlag1 = false;
                bool robotFlag2 = false;
                bool robotFlag3 = false;
                // The three robot flags are read but not used further; only the selection flag and
                // the id list steer the search below.
                settingsRead = ReadRobotSettings(out robotFlag1, out robotFlag2, out robotFlag3, out IsRobotSelection, out SelectedRebarIds);
                
                if (settingsRead && IsRobotSelection)
                {
                    try
                    {
                        SelectedElements = new ElementSet();
                        // Scans only structural framing elements, and the first one whose integer
                        // id equals SelectedRebarIds[0] becomes the only host, after every
                        // collection and cache is reset.
                        IList<Element> framingElements = REXGeomUtility.FilterElements(CommandData.Application.ActiveUIDocument.Document, new BuiltInCategory[] { BuiltInCategory.OST_StructuralFraming });
                        var enumerator = framingElements.GetEnumerator();

                        while (enumerator.MoveNext())
                        {
                            Element element = enumerator.Current as Element;
                            if (element != null)
                            {
                                // An empty id list makes the index throw, and the catch below
                                // handles that like any other failure in this block.
                                if (element.Id.IntegerValue == SelectedRebarIds[0])
                                {
                                    extension.GetBeamData().ObjectType = REX.DReinfBeam.eObjectType.no_type;
                                    BarLookup.ClearAll();
                                    BarCollection.Reset();

                                    ElementSource.Reset();                                        

                                    GeometryBuilder.ResetCache();
                                    SelectedElements.Insert(element);
                                    BarCollection.AddElement(element);
                                    ElementSource.AddElement(element);

                                    // hostFound is set only when BarCollection actually holds the
                                    // element after AddElement, and later it decides whether
                                    // OnSetDialogs runs during parameter loading.
                                    if (BarCollection.GetCount() > 0)
                                    {
                                        hostFound = true;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // Any exception during the search asks the user once; if they confirm,
                        // skipToExport bypasses parameter loading and the Robot verification
                        // return.
                        if (promptUser)
                        {
                            promptUser = extension.ConfirmNewerDataLoad();
                        }
                        if (promptUser)
                        {
                            skipToExport = true;
                        }
                    }
                }


                // In verification mode the method stops here after reporting, so the later steps,
                // including the Robot/RCad export, do not run.
                if (!skipToExport && extension.ExtensionContext.Control.VerifySelection)
                {
                    ShowVerificationErrors();
                    return;
                }
            }
            #endregion

            #region Zakladni nacti atributu


            // Parameter loading runs only when nothing asked to skip and CheckRebarExistence
            // returns true.
            if (!skipToExport && CheckRebarExistence())
            {
                // One state per host in BarCollection, filled in collection order; a break below
                // leaves the entries after it at their default value.
                REX.Common.REXParameter.ParameterState[] parameterStates = new REX.Common.REXParameter.ParameterState[BarCollection.GetCount()];
                for (int i = 0; i < BarCollection.GetCount(); i++)
                {
                    Element host = BarCollection.GetElement(i);
                    parameterStates[i] = extension.Revit.Parameters.State(host);
                    List<Element> linkedElements = new List<Element>();
                    List<string> extensionIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(host, ref linkedElements);
                    // Only hosts whose stored extension ids include this extension's name get
                    // their data loaded; other hosts keep just their recorded state.
                    if (extensionIds.Contains(ThisApplication.Context2.Extension.Name))
                    {
                        // When LoadFromHost fails, the beam data status picks the reaction. A new
                        // or broken extension status asks the user (for example, confirming sets
                        // skipToExport and stops the loop). A different-geometry or
                        // different-params status reports an error and always stops.
                        if (!extension.Revit.Parameters.LoadFromHost(host))
                        {
                            if ((extension.GetBeamData().Status == REXExtensionData.OperationStatus.OperationStatusNewExtension || extension.GetBeamData().Status == REXExtensionData.OperationStatus.OperationStatusErrorData))
                            {
                                if (promptUser)
                                {
                                    promptUser = extension.ConfirmNewerDataLoad();
                                }
                                if (promptUser)
                                {
                                    skipToExport = true;
                                    break;
                                }
                            }
                            else if (extension.GetBeamData().Status == REXExtensionData.OperationStatus.OperationStatusDiffrentGeometry)
                            {
                                extension.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorCheckGeom(), Autodesk.REX.Common.REXErrorLevel.error);
                                skipToExport = true;
                                break;
                            }
                            else if (extension.GetBeamData().Status == REXExtensionData.OperationStatus.OperationStatusDiffrentParams)
                            {
                                extension.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorCheckReinf(), Autodesk.REX.Common.REXErrorLevel.error);
                                skipToExport = true;
                                break;
                            }
                        }

                        // An unlocked beam resets the lookup through its guard interface, and a
                        // locked beam with a non-empty DesignNote re-initializes the lookup from
                        // that note.
                        if (!extension.GetBeamData().GetLocked())
                        {
                            ((SourceAdapters.IOperationGuard)BarLookup).Reset();
                        }
                        else if (extension.GetBeamData().DesignNote.Length > 0)
                        {
                            BarLookup.Initialize(extension.GetBeamData().DesignNote);
                            BarLookup.Reset(false);
                        }

                        // Data from RSA or SOLRADEX with anchorage enabled turns on the arbitrary
                        // reinforcement mode.
                        if (extension.GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.RSA || extension.GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.SOLRADEX)
                        {
                            if (extension.GetBeamData().Anchorage.IsEnabled())
                            {
                                extension.SetArbitraryEnabled(true);
                            }
                        }
                        // hostFound is only ever set on the Robot path, so dialogs are refreshed
                        // here only for a beam matched from the Robot id list.
                        if (hostFound)
                        {
                            OnSetDialogs();
                        }
                    }
                }

                if (!skipToExport)
                {
                    // The stored regional settings name is compared with the current one. Outside
                    // Robot and RCad, and only while promptUser is still true, a mismatch asks the
                    // user, and answering No fails creation and returns.
                    if (extension.GetBeamData().LoadedRegionalSettings != null)
                    {
                        regionalSettingsName = extension.GetBeamData().LoadedRegionalSettings.Selected.Name;
                        if (promptUser && (extension).ExtensionContext.Control.RunContext != "Robot" && (extension).ExtensionContext.Control.RunContext != "RCad" && regionalSettingsName != extension.System.RegionalSettings.RegionalSettingsBase.Selected.Name)
                        {

                            if (MessageBox.Show(ThisApplication.GetExtension().GetWindowForParent(), REX.DReinfBeam.Resources.Strings.Texts.MsgRegionalSettingsChanged2(), REX.DReinfBeam.Resources.Strings.Texts.RexModuleDescription(), MessageBoxButtons.YesNo) == DialogResult.No)
                            {
                                extension.SetCreateFail();
                                return;
                            }
                        }
                    }
                    else
                    {
                        regionalSettingsName = extension.System.RegionalSettings.RegionalSettingsBase.Selected.Name;
                    }


                    // Robot runs reapply the recorded parameter states, and every other context
                    // applies them.
                    if ((extension).ExtensionContext.Control.RunContext == "Robot")
                    {
                        ReapplyParameterStates(parameterStates);
                    }
                    else
                    {
                        ApplyParameterStates(parameterStates);
                    }


                    // A beam that fails the rotation check gets an error and an early return, so
                    // no Robot/RCad export happens for it.
                    if (!HasStraightShape())
                    {
                        extension.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorElementGeom() + "\n" + REX.DReinfBeam.Resources.Strings.Texts.ErrorCrossSectionRotation(), Autodesk.REX.Common.REXErrorLevel.error);
                        return;

                    }
                }
            }
               
            #endregion

            #region Spouštění z Roboru - Export RCad a Robot

            // Reads the current Robot settings from the context, updates them from the beam data,
            // and writes them back through the same context reference.
            if ((extension).ExtensionContext.Control.RunContext == "Robot" || (extension).ExtensionContext.Control.RunContext == "RCad")
            {
                ReinfSettings = new RobotReinfSettings();
                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;
                bool isReinforced = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData().IsReinforced;
                ReinfSettings.Read(ref context);
                ReinfSettings.REXdiams = GetDistinctBarDiameters();

                // Bar and stirrup type ids are collected only when anchorage is enabled, or when
                // load cases are enabled and have at least one group; otherwise the previously
                // read values stay.
                if (extension.GetBeamData().Anchorage.IsEnabled() || (extension.GetBeamData().LoadCases.GetEnabled() && extension.GetBeamData().LoadCases.GetGroups().Count > 0))
                {
                    ReinfSettings.RstBarRebarBarFamilyId = CollectBarTypeIds(ReinfSettings.BarFuncDesc);
                    ReinfSettings.RstStirRebarBarFamilyId = CollectBarTypeIds2(ReinfSettings.StirFuncDesc);
                }

                ReinfSettings.BarDbName = extension.GetBeamData().DesignNote;
                ReinfSettings.ShapeDbName = extension.GetBeamData().SourceName;
                ReinfSettings.ReinfCode = extension.GetBeamData().Remarks;
                ReinfSettings.CultureInfoName = regionalSettingsName;
                

                // The object counts as reinforced when MainRebars is non-empty or the beam data
                // already says IsReinforced.
                if (MainRebars.Count > 0 || isReinforced)
                {
                    ReinfSettings.IsReinfObject = true;
                }
                else
                {
                    ReinfSettings.IsReinfObject = false;
                }

                ReinfSettings.Write(ref context);
            }
            #endregion
        }

        /// <summary>
        /// Returns true only when loaded is true and UpdateGeometryOffsets succeeds for the beam
        /// data. Any other case reports a critical load error and returns false.
        /// </summary>
        public virtual bool OnDataLoaded(bool loaded)
        {
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            if (loaded && UpdateGeometryOffsets(extension.GetBeamData())) 
            {
                // A locked beam rebuilds BarLookup from DesignNote, then prepares all seven
                // section messages and refreshes the dialogs.
                if (extension.GetBeamData().GetLocked())
                {
                    BarLookup.Initialize(extension.GetBeamData().DesignNote);
                    BarLookup.Reset(false);
                }

                #region Připravení hlášky

                extension.GetBeamData().Section1.PrepareMessage();
                extension.GetBeamData().Section2.PrepareMessage();
                extension.GetBeamData().Section3.PrepareMessage();
                extension.GetBeamData().Section4.PrepareMessage();
                extension.GetBeamData().Section5.PrepareMessage();
                extension.GetBeamData().Section6.PrepareMessage();
                extension.GetBeamData().Section7.PrepareMessage();
                if (extension.GetBeamData().GetLocked())
                {
                    OnSetDialogs();
                }
                #endregion

                extension.ToggleTorsionLayout(true);

                // For imported data, anchorage rebuilds the calculation entries from the standard
                // bar and stirrup texts, and turns on arbitrary mode and its layout.
                if (extension.GetBeamData().SourceProgram != REX.DReinfBeam.eSourceProgram.RST)
                {
                    IsSourceImported = true;
                    if (extension.GetBeamData().Anchorage.IsEnabled())
                    {
                        extension.GetBeamData().Calculations.Entries.Clear();
                        extension.GetBeamData().BuildResults(REX.DReinfBeam.Resources.Strings.Texts.StandardBar(), REX.DReinfBeam.Resources.Strings.Texts.StirrupTie());
                        extension.SetArbitraryEnabled(true);
                        extension.ToggleArbitraryLayout(extension.IsArbitraryEnabled());
                    }
                    // With neither primary nor secondary load case groups, load cases and
                    // additional bars are switched off, because imported data has nothing to drive
                    // them.
                    if (extension.GetBeamData().LoadCases.GetSecondaryGroups().Count == 0 && extension.GetBeamData().LoadCases.GetGroups().Count == 0)
                    {
                        extension.GetBeamData().LoadCases.SetEnabled(false);
                        extension.GetBeamData().AdditionalBarsDisabled = true;
                    }
                    HasLoadedData = true;
                }
                return true;

            }

            extension.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorLoadFilesData(), Autodesk.REX.Common.REXErrorLevel.critical);
            return false;
        }

        /// <summary>
        /// Used by both OnCreate and OnDataLoaded, and hands the current beam data to
        /// RunBeamUpdate.
        /// </summary>
        public virtual void OnSetDialogs()
        {
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            RunBeamUpdate(extension.GetBeamData());
        }
        #endregion

        /// <summary>
        /// Reads the bend-direction angle of the first host and accepts it within AngleTolerance of
        /// 0 or of π in absolute value. For example, 3.14159 differs from π by about 2.7e-6 and
        /// passes, while 0.5 fails.
        /// </summary>
        private bool HasStraightShape()
        {
            Element host = BarCollection.GetFirstElement();
            double rotation = REXGeomUtility.GetParameterDbl(host, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE);
            if (System.Math.Abs(System.Math.Abs(rotation)) < AngleTolerance || System.Math.Abs(System.Math.Abs(rotation) - System.Math.PI) < AngleTolerance)
            {
                                     
                  return true;
            }
            return false;        
        }

    }
}
