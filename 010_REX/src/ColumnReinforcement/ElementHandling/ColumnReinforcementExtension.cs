/*
 * Connects the column reinforcement logic to a host element handler. It decides which Revit family
 * instances it can reinforce, builds a text summary of their section geometry, and generates rebar
 * for one element or a list. Ownership checks fill ColumnModel with the accepted elements, and the
 * describe, execute and synchronize paths then read from it. Execute loads any settings already
 * stored on the host, loads a template, runs the base dialogs and run, and counts created rebars
 * to step the progress bar. FinishExecution then resets ColumnModel, the BarCatalog caches and the
 * model view. OnCreate copies stored extension data into the geometry, bars, stirrup and areas
 * objects, and OnRun copies them back using the same integer codes before validating and running.
 */
namespace ColumnReinforcement.ElementHandling
{
    using System;
    using System.Collections.Generic;
    using App.Elements;
    using RebarModel;
    using GroupedUnitModel;
    using PlainUnitModel;
    using SteelData;
    using REX.Common;
    using REX.API;
    using REX.API.Reinforcement.Column;
    using REX.DReinfColumn;
    using REX.DReinfColumn.Resources.Strings;
    using REX.Reinforcement.ReinfAreas.CalculationPoints;

    /// <summary>
    /// Combines the base column rebar export with the element handler interface, so the host can
    /// ask it to compare, describe, own and execute on elements.
    /// </summary>
    internal class ColumnReinforcementExtension : RebarExport.ColumnRebarExtension, App.Elements.IElementHandler
    {
        /// <summary>
        /// Counts rebars created since the last progress step. It is set to zero before each run
        /// and again each time it reaches ProcessedCount.
        /// </summary>
        private int createdRebarCount;
        /// <summary>
        /// Counts the progress steps taken by OnRebarCreated during a run. CorrectProgress compares
        /// it with the entry count and then sets it back to zero.
        /// </summary>
        private int progressStepCount;

#region Dynamic external connector

        public ColumnReinforcementExtension(REX.Common.REXExtension Extension)
            : base(Extension)
        {
            this.createdRebarCount = 0;
            this.progressStepCount = 0;
            // Progress display is off by default. OnRun switches it on only for the length of the
            // base run.
            this.ShowProgress = false;
        }

        /// <summary>
        /// The result is just the == comparison of the two values viewed as DataGeometry; values of
        /// any other type are turned into null by the as casts before comparing.
        /// </summary>
        public bool Compare(REX.API.REXElementData first, REX.API.REXElementData second)
                {
                    DataGeometry firstGeometry = first as DataGeometry;
                    DataGeometry secondGeometry = second as DataGeometry;
                    if (!(firstGeometry == secondGeometry))
                    {
				        return false;
			        }
			        else
			        {
				        return true;
			        }
        }

        /// <summary>
        /// Calls IsOwner first so that ColumnModel holds exactly this element, then builds the
        /// geometry from that model state and attaches a multi-line text summary. Elements that are
        /// not owned give null.
        /// </summary>
        public REX.API.REXElementData GetElementData(Autodesk.Revit.DB.Element element)
                {
            if (this.IsOwner(element))
            {
                // BuildDataGeometry reads the entry that IsOwner has just accepted, so it must run
                // before the ClearEntries call further down.
                DataGeometry geometry = this.BuildDataGeometry();
                string description = "";
                // All values are converted to display units under "UC_SectionDim", so the numbers
                // and the unit name in unitName always agree.
                double h = this.ThisExtension.Units.Display(geometry.H, "UC_SectionDim", 1.0);
                double b = this.ThisExtension.Units.Display(geometry.B, "UC_SectionDim", 1.0);
                double r = this.ThisExtension.Units.Display(geometry.Rad, "UC_SectionDim", 1.0);
                double h1 = this.ThisExtension.Units.Display(geometry.h1, "UC_SectionDim", 1.0);
                double l1 = this.ThisExtension.Units.Display(geometry.l1, "UC_SectionDim", 1.0);
                double l2 = this.ThisExtension.Units.Display(geometry.l2, "UC_SectionDim", 1.0);
                double height = this.ThisExtension.Units.Display(geometry.Height, "UC_SectionDim", 1.0);
                double beamHeight = this.ThisExtension.Units.Display(geometry.H_beam, "UC_SectionDim", 1.0);
                double slabHeight = this.ThisExtension.Units.Display(geometry.H_slab, "UC_SectionDim", 1.0);
                string unitName = this.ThisExtension.Units.DisplayName(REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim);
                // The section type selects which dimensions are listed: 7 shows only r; 3 shows h,
                // b, h1 and l1; 4 adds l2; any other code shows h and b. For example, type 4 gives
                // five lines before the common height lines, each formatted as "name = value
                // unitName".
                int sectionType = geometry.SectType;
                switch (sectionType)
                {
                    case 7:
                        description = string.Concat(new string[]
                        {
                            "r = ",
                            this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", r),
                            " ",
                            unitName,
                            "\n"
                        });
                        break;
                    case 3:
                        description = string.Concat(new string[]
                        {
                            "h = ",
                            this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", h),
                            " ",
                            unitName,
                            "\n"
                        });
                        description = description + "b = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", b) + " " + unitName + "\n";
                        description = description + "h1 = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", h1) + " " + unitName + "\n";
                        description = description + "l1 = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", l1) + " " + unitName + "\n";
                        break;
                    case 4:
                        description = string.Concat(new string[]
                        {
                            "h = ",
                            this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", h),
                            " ",
                            unitName,
                            "\n"
                        });
                        description = description + "b = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", b) + " " + unitName + "\n";
                        description = description + "h1 = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", h1) + " " + unitName + "\n";
                        description = description + "l1 = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", l1) + " " + unitName + "\n";
                        description = description + "l2 = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", l2) + " " + unitName + "\n";
                        break;
                    default:
                        description = string.Concat(new string[]
                        {
                            "h = ",
                            this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", h),
                            " ",
                            unitName,
                            "\n"
                        });
                        description = description + "b = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", b) + " " + unitName + "\n";
                        break;
                }
                // The column height, beam height and slab height lines are added for every section
                // type. The last line has no trailing newline, so a type 7 section ends up with
                // four lines: r, H, Hb and Hs.
                description = description + "H = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", height) + " " + unitName + "\n";
                description = description + "Hb = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", beamHeight) + " " + unitName + "\n";
                description = description + "Hs = " + this.ThisExtension.Units.FormatDisplayValue("UC_SectionDim", slabHeight) + " " + unitName;
                geometry.SetShortDescription = description;
                // Clears the entries left by IsOwner so the next call starts from an empty model.
                ColumnModel.ClearEntries();
                return geometry;
            }
            return null;
        }

        public bool IsOwner(Autodesk.Revit.DB.Element element)
                {
            // A non-FamilyInstance element becomes null here and is rejected by the first test of
            // the condition.
            Autodesk.Revit.DB.FamilyInstance instance = element as Autodesk.Revit.DB.FamilyInstance;
            // Clears earlier entries so that validation sees only this element.
            ColumnModel.ClearEntries();
            // The && chain stops at the first failure, so the material check only runs on a real
            // instance, and AcceptElement and Validate only run when the material is concrete. On
            // success the element is left in ColumnModel for the caller to use.
            if (instance != null && this.HasConcreteMaterial(instance) && ColumnModel.AcceptElement(element) && ColumnModel.Validate(false, App.Levels.LevelFlags.None))
            {
				return true;
			}
            // On rejection the model is emptied, so a failed check leaves no partial entries
            // behind.
            ColumnModel.ClearEntries();
            return false;
        }

        /// <summary>
        /// Like the single-element overload, only elements with concrete material are added; the
        /// result of AddElement is ignored. It is owned if at least one element was added and the
        /// whole set validates. An empty list, or one where nothing was added, is rejected.
        /// </summary>
        public bool IsOwner(List<object> elements)
                {
            // Starts from an empty model so that only entries from this list are counted and
            // validated.
            ColumnModel.ClearEntries();
            for (int i = 0; i < elements.Count; i++)
            {
                // Items are cast with as, so an item that is not an Element or a FamilyInstance
                // reaches HasConcreteMaterial as null.
                Autodesk.Revit.DB.Element element = elements[i] as Autodesk.Revit.DB.Element;
                if (this.HasConcreteMaterial(element as Autodesk.Revit.DB.FamilyInstance))
                    ColumnModel.AcceptElement(element);
            }
            if (ColumnModel.GetEntryCount() > 0)
            {
                if (ColumnModel.Validate(false, App.Levels.LevelFlags.None))
                {
					return true;
				}
            }
            ColumnModel.ClearEntries();
            return false;
        }

        public List<string> Execute(Autodesk.Revit.DB.Element element, string templatePath)
                {
            // A direct cast, so it throws InvalidCastException if ThisExtension is any other
            // extension type.
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
            // LoadBarTypes runs only for an owned element, because of the short-circuit &&. If
            // either test fails, the method goes straight to error collection.
            if (this.IsOwner(element) && BarCatalog.LoadBarTypes())
            {
                // FinishExecution calls EndUpdate on both the success return and the error return.
                ModelView.BeginUpdate();
                List<Autodesk.Revit.DB.Element> list = new List<Autodesk.Revit.DB.Element>();
                // Stored settings are loaded from the host only when the element already carries
                // this extension's id. Existing rebars and linked elements are collected only when
                // that load reports an OK status.
                List<string> extensionsIdFromElement = this.ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref list);
                if (extensionsIdFromElement.Contains(this.ThisApplication.Context2.Extension.Name))
                {
                    if (extension.Revit.Parameters.LoadFromHost(element))
                    {
                        if (extension.GetExtensionData().Status == REX.Common.REXExtensionData.OperationStatus.OperationStatusOK)
                        {
                            this.CollectRebarsForHost(element, extension);
                            this.CollectElementsFromIds(element, extension);
                        }
                    }
                }
                // Resets LoadCount before loading the template, whether or not host data was
                // loaded above.
                extension.GetExtensionData().LoadCount = 0;
                // The run proceeds when the template loads with a status other than NewExtension
                // or ErrorData, or when the path is empty. An empty path still goes through
                // LoadFromFile first, and the run then goes ahead whatever that call returns.
                if ((extension.System.LoadFromFile(templatePath)
                    && extension.GetExtensionData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusNewExtension
                    && extension.GetExtensionData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusErrorData)
                    || templatePath == "")
                {
                    this.createdRebarCount = 0;
                    // The handler is attached only for this run, so OnRebarCreated counts only the
                    // rebars created here. Removing a new delegate with the same target and method
                    // detaches the one added here.
                    BarCatalog.RebarCreated += new RebarLengths.RebarPathLengthCalculator.RebarCreatedHandler(this.OnRebarCreated);
                    // These calls use the base versions, so the OnRun override below, with its
                    // copying of data back into the extension data, is not part of this path.
                    base.OnSetDialogs();
                    base.OnRun();
                    BarCatalog.RebarCreated -= new RebarLengths.RebarPathLengthCalculator.RebarCreatedHandler(this.OnRebarCreated);
                    this.FinishExecution();
                    // An empty list signals success to the caller.
                    return new List<string>();
                }
            }
            // Error messages are read from ColumnModel and BarCatalog before FinishExecution runs
            // its clean-up on them.
            List<string> result = this.CollectErrorMessages(extension);
            this.FinishExecution();
            return result;
        }

        /// <summary>
        /// Follows the single-element flow, but every element in the list that carries this
        /// extension's id is loaded in turn into the same extension data before a single template
        /// load and run.
        /// </summary>
        public List<string> Execute(List<object> elements, string templatePath, bool option)
                {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
            if (this.IsOwner(elements) && BarCatalog.LoadBarTypes())
            {
                ModelView.BeginUpdate();
                // Each item is cast with as, so any item that is not an Element reaches the
                // parameter lookup as null.
                for (int i = 0; i < elements.Count; i++)
                {
                    Autodesk.Revit.DB.Element element = elements[i] as Autodesk.Revit.DB.Element;
                    List<Autodesk.Revit.DB.Element> list = new List<Autodesk.Revit.DB.Element>();
                    List<string> extensionsIdFromElement = this.ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref list);
                    if (extensionsIdFromElement.Contains(this.ThisApplication.Context2.Extension.Name))
                    {
                        if (extension.Revit.Parameters.LoadFromHost(element))
                        {
                            if (extension.GetExtensionData().Status == REX.Common.REXExtensionData.OperationStatus.OperationStatusOK)
                            {
                                this.CollectRebarsForHost(element, extension);
                                this.CollectElementsFromIds(element, extension);
                            }
                        }
                    }
                    // LoadCount is reset after every element, so the template load below always
                    // starts from zero.
                    extension.GetExtensionData().LoadCount = 0;
                }
                if ((extension.System.LoadFromFile(templatePath)
                    && extension.GetExtensionData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusNewExtension
                    && extension.GetExtensionData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusErrorData)
                    || templatePath == "")
                {
                    this.createdRebarCount = 0;
                    BarCatalog.RebarCreated += new RebarLengths.RebarPathLengthCalculator.RebarCreatedHandler(this.OnRebarCreated);
                    base.OnSetDialogs();
                    base.OnRun();
                    BarCatalog.RebarCreated -= new RebarLengths.RebarPathLengthCalculator.RebarCreatedHandler(this.OnRebarCreated);
                    this.FinishExecution();
                    return new List<string>();
                }
            }
            List<string> result = this.CollectErrorMessages(extension);
            this.FinishExecution();
            return result;
        }

        /// <summary>
        /// Loads the template into the extension and accepts it only if the load succeeds, the
        /// status is OK and the loaded geometry equals the given data under DataGeometry's ==.
        /// Every other outcome returns false.
        /// </summary>
        public bool IsValidTemplate(REX.API.REXElementData data, string templatePath)
                {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
            extension.GetExtensionData().LoadCount = 0;
            if (extension.System.LoadFromFile(templatePath))
            {
                if (extension.GetExtensionData().Status == REX.Common.REXExtensionData.OperationStatus.OperationStatusOK)
                {
                    DataGeometry geometry = data as DataGeometry;
                    // Data that is not a DataGeometry becomes null here before the comparison.
                    if (!(extension.GetExtensionData().Geometry == geometry))
                    {
				        return false;
			        }
			        else
			        {
				        return true;
			        }
                }
            }
            return false;
        }

#endregion

#region Body methods

        /// <summary>
        /// Does nothing when the extension has no items. Otherwise it synchronizes the items and
        /// marks creation as failed if none were accepted. On success it copies every stored
        /// section, bar, stirrup and area value into the API objects that the dialogs edit.
        /// </summary>
        public override void OnCreate()
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
            // A source program that is not yet set defaults to RST; a value that is already set is
            // left alone.
            if (extension.GetExtensionData().SourceProgram == eSourceProgram.NotSet)
            {
                extension.GetExtensionData().SourceProgram = eSourceProgram.RST;
            }
            if (extension.GetItems().Count != 0)
            {
                this.SynchronizeElements(extension.GetItems());
                // An empty ColumnModel after synchronization means no element passed preparation,
                // so creation stops before any values are copied.
                if (ColumnModel.GetEntryCount() == 0)
                {
                    extension.SetCreateFail();
                    return;
                }
                this.OnSetDialogs();
                extension.GetGeometry().Width = extension.GetExtensionData().Geometry.B;
                extension.GetGeometry().Height = extension.GetExtensionData().Geometry.H;
                extension.GetGeometry().Radius = extension.GetExtensionData().Geometry.Rad;
                extension.GetGeometry().H1 = extension.GetExtensionData().Geometry.h1;
                extension.GetGeometry().L1 = extension.GetExtensionData().Geometry.l1;
                extension.GetGeometry().L2 = extension.GetExtensionData().Geometry.l2;
                extension.GetGeometry().HeightBeam = extension.GetExtensionData().Geometry.H_beam;
                extension.GetGeometry().HeightSlab = extension.GetExtensionData().Geometry.H_slab;
                // These stored fields are read back as bar counts. The int cast drops any
                // fractional part, so a stored 3.9 becomes 3. OnRun writes the counts back into
                // the same three fields.
                extension.GetBars().NumberBarWidth = (int)extension.GetExtensionData().SectionParams.CoverTop;
                extension.GetBars().NumberBarHeight = (int)extension.GetExtensionData().SectionParams.CoverSide;
                extension.GetBars().NumberBarCircular = (int)extension.GetExtensionData().SectionParams.CoverBottom;
                // The dowel length and its three dimensions come from CoverEnd, SpacingStart,
                // SpacingEnd and SpacingMiddle, and OnRun writes them back to the same fields.
                extension.GetBars().LengthDowel = extension.GetExtensionData().SectionParams.CoverEnd;
                extension.GetBars().Dimension1Dowel = extension.GetExtensionData().SectionParams.SpacingStart;
                extension.GetBars().Dimension2Dowel = extension.GetExtensionData().SectionParams.SpacingEnd;
                extension.GetBars().Dimension3Dowel = extension.GetExtensionData().SectionParams.SpacingMiddle;
                // ToApiRebar returns null when either the bar set or the bend is missing, so the
                // dowel or longitudinal bar can be null here.
                extension.GetBars().BarDowel = this.ToApiRebar(extension.GetExtensionData().SectionParams.BottomDiameter, extension.GetExtensionData().SectionParams.BottomBarSelected);
                extension.GetBars().BarLongitudinal = this.ToApiRebar(extension.GetExtensionData().SectionParams.TopDiameter, extension.GetExtensionData().SectionParams.TopBarSelected);
                // The four bar hooks are read from the MountPreset, TiePreset, TopBarPreset and
                // StirrupPreset fields. OnRun stores the hook names into BottomBarName, MountName,
                // TopBarName and StirrupName.
                extension.GetBars().HookDowelBottom = this.ToApiHook(extension.GetExtensionData().SectionParams.MountPreset);
                extension.GetBars().HookDowelTop = this.ToApiHook(extension.GetExtensionData().SectionParams.TiePreset);
                extension.GetBars().HookLongitudinalBottom = this.ToApiHook(extension.GetExtensionData().SectionParams.TopBarPreset);
                extension.GetBars().HookLongitudinalTop = this.ToApiHook(extension.GetExtensionData().SectionParams.StirrupPreset);
                // Codes 1 to 4 map to None, Rectangular, Round and SplitRound. Any other code
                // leaves Type as it was, and OnRun uses the inverse mapping.
                int type = extension.GetExtensionData().SectionParams.BarShape;
                switch (type)
                {
                    case 3:
                        extension.GetBars().Type = DowelType.Round;
                        break;
                    case 1:
                        extension.GetBars().Type = DowelType.None;
                        break;
                    case 2:
                        extension.GetBars().Type = DowelType.Rectangular;
                        break;
                    case 4:
                        extension.GetBars().Type = DowelType.SplitRound;
                        break;
                }
                // Stirrup spacings, offset and dense-zone length are copied one to one. OnRun
                // reverses each of these assignments.
                extension.GetStirrup().DistanceNZone = extension.GetExtensionData().BarLayout.RegularSpacing;
                extension.GetStirrup().DistanceTZone = extension.GetExtensionData().BarLayout.DenseSpacing;
                extension.GetStirrup().LapSplice = extension.GetExtensionData().BarLayout.TieOffset;
                extension.GetStirrup().LengthTZone = extension.GetExtensionData().BarLayout.DenseZoneLength;
                extension.GetStirrup().Bar = this.ToApiRebar(extension.GetExtensionData().BarLayout.MainBarSet, extension.GetExtensionData().BarLayout.MainBar);
                // The first and second hooks of the layout become the stirrup's start and end
                // hooks.
                extension.GetStirrup().HookStart = this.ToApiHook(extension.GetExtensionData().BarLayout.GetFirstHook());
                extension.GetStirrup().HookEnd = this.ToApiHook(extension.GetExtensionData().BarLayout.GetSecondHook());
                extension.GetStirrup().Cover = this.ToApiCover(extension.GetExtensionData().BarLayout.Cover);
                extension.GetStirrup().ChosenStirrupDistributionToBeam = extension.GetExtensionData().BarLayout.UseBeamDepth;
                extension.GetStirrup().Spiral = extension.GetExtensionData().BarLayout.SecondaryOption;
                // Layout codes are 1 Rectangular, 2 Polygonal, 3 Truss and 4 Circular. Any other
                // code leaves TypeShape unchanged.
                int type2 = extension.GetExtensionData().BarLayout.LayoutType;
                switch (type2)
                {
                    case 1:
                        extension.GetStirrup().TypeShape = StirrupShape.Rectangular;
                        break;
                    case 2:
                        extension.GetStirrup().TypeShape = StirrupShape.Polygonal;
                        break;
                    case 4:
                        extension.GetStirrup().TypeShape = StirrupShape.Circular;
                        break;
                    case 3:
                        extension.GetStirrup().TypeShape = StirrupShape.Truss;
                        break;
                }
                // Surface codes are 1 None, 2 Rectangular and 3 Circular. Any other code leaves
                // TypeDistance unchanged.
                int type3 = extension.GetExtensionData().BarLayout.SurfaceType;
                switch (type3)
                {
                    case 3:
                        extension.GetStirrup().TypeDistance = DistributionType.Circular;
                        break;
                    case 2:
                        extension.GetStirrup().TypeDistance = DistributionType.Rectangular;
                        break;
                    case 1:
                        extension.GetStirrup().TypeDistance = DistributionType.None;
                        break;
                }
                List<REX.API.Reinforcement.Column.ReinfAreaColumn> list = new List<REX.API.Reinforcement.Column.ReinfAreaColumn>();
                // Each stored area is cast to the calculation-point column type, which throws if a
                // different area type is in the list. Only the position and the two areas are
                // carried over.
                for (int i = 0; i < extension.GetExtensionData().AreaList.Count(); i++)
                {
                    REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn reinfAreaColumn = (REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn)extension.GetExtensionData().AreaList.Areas[i];
                    REX.API.Reinforcement.Column.ReinfAreaColumn reinfAreaColumn2 = new REX.API.Reinforcement.Column.ReinfAreaColumn();
                    reinfAreaColumn2.Position = reinfAreaColumn.Position;
                    reinfAreaColumn2.AreaAlongB = reinfAreaColumn.ReinfAlongB;
                    reinfAreaColumn2.AreaAlongH = reinfAreaColumn.ReinfAlongH;
                    list.Add(reinfAreaColumn2);
                }
                // The required reinforcement is set as one whole list built from the stored areas.
                extension.GetReinforcementAreas().SetRequiredReinforcement(list);
            }
        }

        /// <summary>
        /// Writes the values edited in the API objects back into the extension data, using the same
        /// codes OnCreate reads. It then refreshes or fills the reinforcement data, validates each
        /// data block, and runs the base calculation with progress shown.
        /// </summary>
        public override void OnRun()
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
            // The bar counts go back into the CoverTop, CoverSide and CoverBottom fields that
            // OnCreate read them from.
            extension.GetExtensionData().SectionParams.CoverTop = extension.GetBars().NumberBarWidth;
            extension.GetExtensionData().SectionParams.CoverSide = extension.GetBars().NumberBarHeight;
            extension.GetExtensionData().SectionParams.CoverBottom = extension.GetBars().NumberBarCircular;
            extension.GetExtensionData().SectionParams.CoverEnd = extension.GetBars().LengthDowel;
            extension.GetExtensionData().SectionParams.SpacingStart = extension.GetBars().Dimension1Dowel;
            extension.GetExtensionData().SectionParams.SpacingEnd = extension.GetBars().Dimension2Dowel;
            extension.GetExtensionData().SectionParams.SpacingMiddle = extension.GetBars().Dimension3Dowel;
            DowelType type = extension.GetBars().Type;
            // A DowelType outside the four listed values leaves BarShape at its previous code.
            switch (type)
            {
                case DowelType.None:
                    extension.GetExtensionData().SectionParams.BarShape = 1;
                    break;
                case DowelType.Rectangular:
                    extension.GetExtensionData().SectionParams.BarShape = 2;
                    break;
                case DowelType.Round:
                    extension.GetExtensionData().SectionParams.BarShape = 3;
                    break;
                case DowelType.SplitRound:
                    extension.GetExtensionData().SectionParams.BarShape = 4;
                    break;
            }
            extension.GetExtensionData().BarLayout.RegularSpacing = extension.GetStirrup().DistanceNZone;
            extension.GetExtensionData().BarLayout.DenseSpacing = extension.GetStirrup().DistanceTZone;
            extension.GetExtensionData().BarLayout.TieOffset = extension.GetStirrup().LapSplice;
            extension.GetExtensionData().BarLayout.DenseZoneLength = extension.GetStirrup().LengthTZone;
            extension.GetExtensionData().BarLayout.UseBeamDepth = extension.GetStirrup().ChosenStirrupDistributionToBeam;
            extension.GetExtensionData().BarLayout.SecondaryOption = extension.GetStirrup().Spiral;
            StirrupShape typeShape = extension.GetStirrup().TypeShape;
            // Uses the inverse of OnCreate's layout mapping; a shape not listed keeps the old
            // LayoutType.
            switch (typeShape)
            {
                case StirrupShape.Polygonal:
                    extension.GetExtensionData().BarLayout.LayoutType = 2;
                    break;
                case StirrupShape.Rectangular:
                    extension.GetExtensionData().BarLayout.LayoutType = 1;
                    break;
                case StirrupShape.Circular:
                    extension.GetExtensionData().BarLayout.LayoutType = 4;
                    break;
                case StirrupShape.Truss:
                    extension.GetExtensionData().BarLayout.LayoutType = 3;
                    break;
            }
            DistributionType typeDistance = extension.GetStirrup().TypeDistance;
            // Uses the inverse of OnCreate's surface mapping; a value not listed keeps the old
            // SurfaceType.
            switch (typeDistance)
            {
                case DistributionType.None:
                    extension.GetExtensionData().BarLayout.SurfaceType = 1;
                    break;
                case DistributionType.Rectangular:
                    extension.GetExtensionData().BarLayout.SurfaceType = 2;
                    break;
                case DistributionType.Circular:
                    extension.GetExtensionData().BarLayout.SurfaceType = 3;
                    break;
            }
            // Copies the required areas into a local list before the stored list is cleared, so
            // the loop never reads from a list while it is being rebuilt.
            List<REX.API.Reinforcement.Column.ReinfAreaColumn> list = new List<REX.API.Reinforcement.Column.ReinfAreaColumn>();
            list.AddRange(extension.GetReinforcementAreas().GetRequiredReinforcement());
            extension.GetExtensionData().AreaList.Areas.Clear();
            for (int i = 0; i < list.Count; i++)
            {
                // Each area starts from position 0 with NaN areas and is then overwritten with the
                // values from the API list.
                REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn reinfAreaColumn = new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaColumn(0.0, double.NaN, double.NaN);
                reinfAreaColumn.Position = list[i].Position;
                reinfAreaColumn.ReinfAlongB = list[i].AreaAlongB;
                reinfAreaColumn.ReinfAlongH = list[i].AreaAlongH;
                extension.GetExtensionData().AreaList.Areas.Add(reinfAreaColumn);
            }
            // For each bar, the second ref argument receives the bar name and the third receives
            // the material name. The material name is cleared even when no bar is given.
            this.StoreBarData(extension.GetBars().BarLongitudinal, ref extension.GetExtensionData().SectionParams.TopDiameterName, ref extension.GetExtensionData().SectionParams.TopDiameterSelection);
            this.StoreBarData(extension.GetBars().BarDowel, ref extension.GetExtensionData().SectionParams.BottomDiameterName, ref extension.GetExtensionData().SectionParams.BottomDiameterSelection);
            this.StoreBarData(extension.GetStirrup().Bar, ref extension.GetExtensionData().BarLayout.MainBarSetName, ref extension.GetExtensionData().BarLayout.MainBarName);
            this.StoreHookData(extension.GetBars().HookDowelBottom, ref extension.GetExtensionData().SectionParams.BottomBarName);
            this.StoreHookData(extension.GetBars().HookDowelTop, ref extension.GetExtensionData().SectionParams.MountName);
            this.StoreHookData(extension.GetBars().HookLongitudinalBottom, ref extension.GetExtensionData().SectionParams.TopBarName);
            this.StoreHookData(extension.GetBars().HookLongitudinalTop, ref extension.GetExtensionData().SectionParams.StirrupName);
            // Truss stirrup hooks go to the tie name fields with no angle check. Other shapes go
            // to the stirrup name fields, but only hooks whose angle lies between π/2 and π are
            // accepted.
            if (extension.GetStirrup().TypeShape == StirrupShape.Truss)
            {
                this.StoreHookData(extension.GetStirrup().HookStart, ref extension.GetExtensionData().BarLayout.FirstTieName);
                this.StoreHookData(extension.GetStirrup().HookEnd, ref extension.GetExtensionData().BarLayout.SecondTieName);
            }
            else
            {
                this.StoreStirrupHookData(extension.GetStirrup().HookStart, ref extension.GetExtensionData().BarLayout.FirstStirrupName);
                this.StoreStirrupHookData(extension.GetStirrup().HookEnd, ref extension.GetExtensionData().BarLayout.SecondStirrupName);
            }
            // All four cover fields are updated together, or left unchanged when no cover is
            // given.
            this.StoreCoverData(extension.GetStirrup().Cover, ref extension.GetExtensionData().BarLayout.Cover, ref extension.GetExtensionData().BarLayout.EdgeDistance, ref extension.GetExtensionData().BarLayout.CoverName, ref extension.GetExtensionData().BarLayout.CoverIndex);
            // Extended data is restored and other data is populated from scratch, so the chosen
            // branch decides whether earlier reinforcement data is kept.
            if (extension.GetExtensionData().IsExtended())
            {
                this.RestoreReinforcementData();
            }
            else
            {
                this.PopulateReinforcementData();
            }
            // The state block, section parameters, layout and areas are validated in that order,
            // after all the values above are written and before the base run uses them.
            extension.GetExtensionData().StateBlock.Validate();
            extension.GetExtensionData().SectionParams.Validate();
            extension.GetExtensionData().BarLayout.Validate();
            extension.GetExtensionData().AreaList.Validate();
            // Progress is shown only while the base run executes and is switched off again
            // afterwards.
            this.ShowProgress = true;
            base.OnRun();
            this.ShowProgress = false;
        }

        public override bool OnClear()
        {
            return base.OnClear();
        }

        /// <summary>
        /// Always reports false, whatever flag is passed in.
        /// </summary>
        public override bool OnDataLoaded(bool value)
        {
            return false;
        }

        public override void OnSetDialogs()
        {
            base.OnSetDialogs();
        }

        /// <summary>
        /// Shows nothing, so validation problems reach callers only as the strings returned by
        /// CollectErrorMessages.
        /// </summary>
        public override void ShowValidationErrors()
        {
        }

        /// <summary>
        /// Řídící událost pro postup v generování artiklu.
        /// </summary>
        private void OnRebarCreated(Autodesk.Revit.DB.Structure.Rebar rebar)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
            // One progress step is taken for every ProcessedCount rebars. With ProcessedCount of
            // 12, the 12th and 24th rebars each take a step and reset the counter, so 30 rebars
            // give two steps. If ProcessedCount is 0, the counter is at least 1 after the
            // increment, so no step is ever taken.
            this.createdRebarCount++;
            if (this.createdRebarCount == this.ProcessedCount)
            {
                this.createdRebarCount = 0;
                this.progressStepCount++;
                extension.System.SystemBase.Tools.Prograss.Step();
            }
        }

        /// <summary>
        /// Korekce postupu v progresbaru při nepřesném výpočtu měrné jednotky.
        /// </summary>
        private void CorrectProgress()
        {
            // Moves the progress bar by the gap between entries and steps taken: 5 entries with 3
            // steps gives +2, and 5 entries with 7 steps gives -2. FinishExecution calls this
            // before ClearEntries, so the entry count is still that of the run.
            if (this.progressStepCount != ColumnModel.GetEntryCount())
            {
                int step = ColumnModel.GetEntryCount() - this.progressStepCount;
                ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
                extension.System.SystemBase.Tools.Prograss.Position += step;
            }
            // Resets the counter so the next run starts counting from zero.
            this.progressStepCount = 0;
        }

        private void FinishExecution()
        {
            // Progress is corrected first, while ColumnModel still holds the run's entries. After
            // that the bar caches and entries are cleared, the model view update is ended, and the
            // hosted lists are cleared.
            this.CorrectProgress();
            BarCatalog.ClearCaches();
            ColumnModel.ClearEntries();
            ModelView.EndUpdate();
            this.ClearHostedLists();
        }

#endregion

#region Help method

        /// <summary>
        /// Doplní e seznamu objektů pro generování chybějící elementy a sjednotí typ na FamilyInstance.
        /// </summary>
        private bool PrepareElements(List<object> elements)
        {
            // Keeps only the family instances from the input; items of any other type are dropped
            // without an error.
            List<Autodesk.Revit.DB.FamilyInstance> instances = new List<Autodesk.Revit.DB.FamilyInstance>();
            int i = 0;
            while (i < elements.Count)
            {
                Autodesk.Revit.DB.FamilyInstance instance = elements[i] as Autodesk.Revit.DB.FamilyInstance;
                if (instance != null)
                {
                    instances.Add(instance);
                }
                i++;
            }
            // With no family instances at all, a select-type error is reported. With instances but
            // none of concrete material, an element error is reported. Both cases return false.
            if (instances.Count != 0)
            {
                for (i = 0; i <= instances.Count - 1; i++)
                {
                    if (this.HasConcreteMaterial(instances[i]))
                    {
						ColumnModel.AcceptElement(instances[i]);
					}
                }
                App.Levels.LevelFlags level = App.Levels.LevelFlags.None;
                if (ColumnModel.GetEntryCount() != 0)
                {
                    // BarCatalog.Initialize runs only if validation passes, but model problems and
                    // catalog errors are reported in both cases.
                    bool result = ColumnModel.Validate(false, level) && BarCatalog.Initialize(false);
                    ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension).ReportErrors(ColumnModel.GetProblems());
                    ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension).ReportErrors(BarCatalog.Errors);
                    return result;
                }
                ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension).ReportError(Texts.ErrorElement(), Autodesk.REX.Common.REXErrorLevel.Error);
                return false;
            }
            else
            {
                ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension).ReportError(Texts.ErrorSelectType(), Autodesk.REX.Common.REXErrorLevel.Error);
                return false;
            }
        }

        /// <summary>
        /// Spustí synchronizaci z konektoru.
        /// </summary>
        private void SynchronizeElements(List<object> elements)
		{
			// Prepares the items, then records the parameter state of each accepted instance in
			// entry order and loads the host data of instances that carry this extension's id. It
			// finally applies the recorded states as one array whose length matches the entry
			// count.
			ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension;
			if(this.PrepareElements(elements))
			{
				// The array is sized from the entry count right after preparation, so index i
				// matches ColumnModel's i-th family instance.
				REX.Common.REXParameter.ParameterState[] array = new REX.Common.REXParameter.ParameterState[ColumnModel.GetEntryCount()];
				for(int i = 0; i < ColumnModel.GetEntryCount(); i ++)
				{
					Autodesk.Revit.DB.Element element = ColumnModel.GetFamilyInstance(i);
					array[i] = extension.Revit.Parameters.State(element);
					List<Autodesk.Revit.DB.Element> list = new List<Autodesk.Revit.DB.Element>();
					List<string> extensionsIdFromElement = this.ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref list);
					if(extensionsIdFromElement.Contains(this.ThisApplication.Context2.Extension.Name))
					{
						if(extension.Revit.Parameters.LoadFromHost(element) || extension.GetExtensionData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusNewExtension)
						{
							REX.Common.REXExtensionData.OperationStatus status = extension.GetExtensionData().Status;
						}
					}
				}
				this.ApplyParameterStates(array);
			}
		}

        /// <summary>
        /// Sepsání znaku do hlášky.
        /// </summary>
        private List<string> CollectErrorMessages(ColumnReinforcement.Calculation.ColumnReinforcementExtension extension)
        {
            // Translates bar catalog errors first and then model problems. If TryGetErrorMessage
            // returns true for an error, its message is added and the list is returned at once.
            // For example, if the first of two catalog errors returns true, the result holds only
            // that one message.
            List<Diagnostics.TypedException> lotPattern = ColumnModel.GetProblems();
            List<Diagnostics.TypedException> rebarLayout = BarCatalog.Errors;
            List<string> list = new List<string>();
            for (int i = 0; i < rebarLayout.Count; i++)
            {
                string item = "";
                bool end = extension.TryGetErrorMessage(rebarLayout[i], out item);
                list.Add(item);
                if (end)
                {
					return list;
				}
            }
            for (int j = 0; j < lotPattern.Count; j++)
            {
                string item2 = "";
                bool end2 = extension.TryGetErrorMessage(lotPattern[j], out item2);
                list.Add(item2);
                if (end2)
                {
					return list;
				}
            }
            // When neither source has any errors, the single text "Error" is returned, so a failed
            // execute never gives an empty list.
            if (list.Count == 0)
            {
				list.Add("Error");
			}
            return list;
        }

        /// <summary>
        /// Převod dat z REX.API.Reinforcement.Rebar do geometrickách dat.
        /// </summary>
        private void StoreBarData(REX.API.Reinforcement.Rebar rebar, ref string barName, ref string materialName)
        {
            // The material name is cleared even when no rebar is given; the bar name changes only
            // when the catalog lookup returns a non-empty value.
            materialName = "";
            if (rebar != null)
            {
                // The steel properties are copied field by field into the internal material. A
                // material that is not MaterialSteel leaves the bend without a material.
                MaterialSteel materialSteel = rebar.MaterialBar as MaterialSteel;
                SteelMaterial steelMaterial;
                if (materialSteel != null)
                {
                    steelMaterial = new SteelMaterial();
                    steelMaterial.DampingRatio = materialSteel.DampingRatio;
                    steelMaterial.MinimumTensileStress = materialSteel.MinimumTensilStress;
                    steelMaterial.MinimumYieldStress = materialSteel.MinimumYieldStress;
                    steelMaterial.SetName(materialSteel.Name);
                    steelMaterial.SetPoissonRatio(materialSteel.PoissonRatio);
                    steelMaterial.ReductionFactor = materialSteel.ReductionFactor;
                    steelMaterial.ShearModulus = materialSteel.ShearModulus;
                    steelMaterial.SetThermalExpansion(materialSteel.ThermalExpansionCoeff);
                    steelMaterial.SetDensity(materialSteel.UnitWeight);
                    steelMaterial.YoungModulus = materialSteel.YoungModulus;
                }
                else
                {
                    steelMaterial = null;
                }
                // The single bend diameter is used for all three bend values of the internal bend.
                RebarBend bend = new RebarBend(rebar.BendDiameter, rebar.BendDiameter, rebar.BendDiameter, steelMaterial);
                BarSet barSet = new BarSet(rebar.Name, rebar.Diameter, bend);
                // Finds the catalog bar type that matches the constructed set and reads it back
                // with its material. The material name is taken from the first bar of the result,
                // if that bar has a material.
                BarSet storedBarSet = Helpers.RebarMaterialHelper.ReadRebarBarDataWithMaterial(this.ActiveDocument, BarCatalog.FindBarType(barSet));
                if (storedBarSet.Count() > 0)
                {
                    RebarBend storedBend = storedBarSet.GetBar(0);
                    if (null != storedBend.GetMaterial())
                    {
                        materialName = storedBend.GetMaterial().GetName();
                    }
                }
                if (storedBarSet.GetValue() != "")
                {
                    barName = storedBarSet.GetValue();
                }
            }
        }

        /// <summary>
        /// Nastavení geometrických dat podle typu prutu.
        /// </summary>
        private void StoreHookData(REX.API.Reinforcement.Hook hook, ref string hookName)
        {
            // A null hook leaves the name unchanged. Otherwise the standard-style catalog hook
            // that matches the name, angle and length factor supplies the name, but only when that
            // name is not empty.
            if (hook != null)
            {
                RebarHook rebarHook = new RebarHook(hook.Name, hook.Angle, hook.LengthFactory);
                RebarHook storedHook = Helpers.RebarMaterialHelper.ReadRebarHookData(BarCatalog.FindHookType(rebarHook, Autodesk.Revit.DB.Structure.RebarStyle.Standard));
                if (storedHook.GetValue() != "")
                {
                    hookName = storedHook.GetValue();
                }
            }
        }

        /// <summary>
        /// Nastavení geometrických dat podle typu prutu.
        /// </summary>
        private void StoreStirrupHookData(REX.API.Reinforcement.Hook hook, ref string hookName)
        {
            if (hook != null)
            {
                // Accepts angles in the closed range from π/2 to π, with a 1E-05 tolerance at each
                // end, because && binds tighter than ||. For example, 135° (about 2.356 rad) and
                // exactly 90° pass, while 45° (about 0.785 rad) is skipped and the name stays as
                // it was.
                double minAngle = Math.PI / 2.0;
                double maxAngle = Math.PI;
				if(minAngle < hook.Angle && hook.Angle < maxAngle || (Math.Abs (minAngle - hook.Angle) < 1E-05 || Math.Abs (maxAngle - hook.Angle) < 1E-05))
				{
					RebarHook rebarHook = new RebarHook(hook.Name, hook.Angle, hook.LengthFactory);
					RebarHook storedHook = Helpers.RebarMaterialHelper.ReadRebarHookData(BarCatalog.FindHookType(rebarHook, Autodesk.Revit.DB.Structure.RebarStyle.Standard));
					if(storedHook.GetValue() != "")
					{
						hookName = storedHook.GetValue();
					}
				}
            }
        }

        /// <summary>
        /// Nastavení geometrických dat podle krytí.
        /// </summary>
        private void StoreCoverData(REX.API.Reinforcement.Cover cover, ref CoverModel.CoverDistance coverDistance, ref double distance, ref string name, ref int index)
        {
            // A null cover leaves all four outputs unchanged. A name found among the mounting
            // parts copies that part, its distance, its name and its index. A name that is not
            // found sets a null part, the API distance, an empty name and index -1.
            if (cover != null)
            {
                CoverModel.CoverDistance storedCover = ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().FindMountingPart(cover.Name, -1);
                if (null != storedCover)
                {
                    coverDistance = storedCover;
                    distance = storedCover.Distance;
                    name = storedCover.GetValue();
                    index = ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().IndexOfMountingPart(storedCover.GetValue());
                }
                else
                {
                    coverDistance = null;
                    distance = cover.Distance;
                    name = "";
                    index = -1;
                }
            }
        }

        /// <summary>
        /// Převod geometrických dat do dat pro genoratin návrhu.
        /// </summary>
        private REX.API.Reinforcement.Rebar ToApiRebar(BarSet barSet, RebarBend bend)
        {
            // Returns null unless both the bar set and the bend are present. The steel material is
            // copied field by field into the API material type.
            REX.API.Reinforcement.Rebar rebar = null;
            if (null != barSet && null != bend)
            {
                SteelMaterial steelMaterial = bend.GetMaterial() as SteelMaterial;
                MaterialSteel materialSteel = null;
                if (null != steelMaterial)
                {
                    materialSteel = new MaterialSteel();
                    materialSteel.DampingRatio = steelMaterial.DampingRatio;
                    materialSteel.MinimumTensilStress = steelMaterial.MinimumTensileStress;
                    materialSteel.MinimumYieldStress = steelMaterial.MinimumYieldStress;
                    materialSteel.PoissonRatio = steelMaterial.GetPoissonRatio();
                    materialSteel.ReductionFactor = steelMaterial.ReductionFactor;
                    materialSteel.ShearModulus = steelMaterial.ShearModulus;
                    materialSteel.ThermalExpansionCoeff = steelMaterial.GetThermalExpansion();
                    materialSteel.UnitWeight = steelMaterial.GetDensity();
                    materialSteel.YoungModulus = steelMaterial.YoungModulus;
                    materialSteel.Name = steelMaterial.GetName();
                    // A material whose name equals the null-material text is dropped, so the rebar
                    // gets no material even though its fields were copied.
                    if (steelMaterial.GetName() == Texts.FormTypeMaterialNull())
                    {
						materialSteel = null;
					}
                }
                rebar = new REX.API.Reinforcement.Rebar();
                rebar.Name = barSet.GetValue();
                rebar.Diameter = barSet.Diameter();
                rebar.BendDiameter = bend.GetBendDiameter();
                rebar.MaterialBar = materialSteel;
            }
            return rebar;
        }

        /// <summary>
        /// Převod geometrických dat do dat pro genoratin návrhu.
        /// </summary>
        private REX.API.Reinforcement.Hook ToApiHook(RebarHook rebarHook)
        {
            // A null catalog hook gives a null API hook; otherwise the name, angle and length
            // factor are copied.
            REX.API.Reinforcement.Hook hook = null;
            if (null != rebarHook)
            {
                hook = new REX.API.Reinforcement.Hook();
                hook.Name = rebarHook.GetValue();
                hook.Angle = rebarHook.GetAngle();
                hook.LengthFactory = rebarHook.GetLengthFactor();
            }
            return hook;
        }

        /// <summary>
        /// Převod geometrických dat do dat pro genoratin návrhu.
        /// </summary>
        private REX.API.Reinforcement.Cover ToApiCover(CoverModel.CoverDistance coverDistance)
        {
            // A null cover distance gives a null API cover; otherwise only the name and distance
            // are carried over.
            REX.API.Reinforcement.Cover cover = null;
            if (null != coverDistance)
            {
                cover = new REX.API.Reinforcement.Cover();
                cover.Name = coverDistance.GetValue();
                cover.Distance = coverDistance.Distance;
            }
            return cover;
        }
#endregion
    }
}
