/*
 * Builds and exports the reinforcement of the active Robot concrete column from inside a
 * dialog-driven extension. OnCreate checks the Robot API version, loads any data stored for the
 * column and prepares the shared reinforcement settings. OnSetDialogs and OnDataLoaded fill the
 * extension data from the column and reconcile it with stored data. OnRun turns that data into a
 * section description and three parameter records, runs the calculation, and then either hands the
 * result to the RCad editor or stores the bars, transforms them into host shapes, exports them to
 * the column and saves the data back. The flags DataLoaded, HostDataLoaded and ResetGeometry, and
 * the settings object created in OnCreate, carry state from the earlier callbacks into OnRun.
 */
namespace BaseControls
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using System.Linq;
    using REX.Common;
    using REX.Common.Geometry;
    using REX.Common.Robot;
    using static REX.Common.REXSystem;
    using REX.ContentGenerator;
    using REX.ContentGenerator.Families;
    using REX.ContentGenerator.Converters;

#pragma warning disable 1591  // removes warnings from compiler about missing documentation
    /// <summary>
    /// Dialog callback handler for the column reinforcement extension. Each callback casts
    /// ThisExtension to the calculation extension type and works on the data object returned by
    /// GetExtensionData, so that cast must hold for every callback.
    /// </summary>
    internal class ColumnReinforcementExtension : REX.Common.REXExtensionObject, App.Dialogs.IDialogHandler
    {
        #region Constants

        /// <summary>
        /// Name the three slots of layout.Segments: slot 0 is filled by SetLongitudinalBars, slot 1
        /// by SetSecondaryBars and slot 2 by SetStirrups, which index the array with these same
        /// literal values.
        /// </summary>
        private const int MainBarsIndex = 0;
        private const int SecondaryBarsIndex = 1;
        private const int TransverseBarsIndex = 2;

        #endregion

        #region Fields

        /// <summary>
        /// Set to true only at the very end of a successful OnDataLoaded. When true, OnRun clears
        /// the column's reinforcement and re-exports the stored secondary reinforcement before it
        /// exports the newly calculated bars.
        /// </summary>
        public bool DataLoaded;
        /// <summary>
        /// Result of LoadFromHost in OnCreate. When false, OnSetDialogs takes the edge distance
        /// from the column cover, and WriteRCadSettings marks the settings as not holding a
        /// reinforcement object and clears the parametric-bars flag.
        /// </summary>
        public bool HostDataLoaded;
        /// <summary>
        /// Set in OnDataLoaded when the user keeps the stored geometry over the column's own. It
        /// makes OnRun write the stored geometry to the column before calculating.
        /// </summary>
        public bool ResetGeometry;
        /// <summary>
        /// Created in OnCreate and reused by OnRun, RunInRCad and WriteRCadSettings. OnRun adds to
        /// its diameter lists and reads its steel flags, so OnCreate must have run first.
        /// </summary>
        private RobotReinfSettings reinfSettings;

        #endregion

        #region Constructors

        /// <summary>
        /// Passes the extension to the base object; every method reaches it again through
        /// ThisExtension.
        /// </summary>
        public ColumnReinforcementExtension(REX.Common.REXExtension Extension) : base(Extension)
        {
        }

        static ColumnReinforcementExtension()
        {
        }

        #endregion

        #region IDialogHandler Members

        /// <summary>
        /// Gets the extension ready before any dialog is shown. Data with no source program is
        /// treated as data for this host. The setup stops early when the Robot API is older than
        /// the minimum.
        /// </summary>
        void App.Dialogs.IDialogHandler.OnCreate()
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            // Data with SourceProgram NotSet is marked as RSA. OnRun's bottom-reference flag and
            // OnDataLoaded's database check both read this field.
            if (extension.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.NotSet)
            {
                extension.GetExtensionData().SourceProgram = REX.DReinfColumn.eSourceProgram.RSA;
            }

            // This exporter is built without the Robot application. OnRun builds its own exporter
            // with the application and the settings.
            RobotRebarExport.RobotRebarExporter exporter = new RobotRebarExport.RobotRebarExporter();

            // Check the minimal version of the Robot API component
            string minimalVersion = "23.3.0.3434";
            // When the installed component is too old, the message gets the required version as
            // its first argument and the installed one as its second. SetCreateFail then ends the
            // creation, and the return skips creating reinfSettings.
            if (!exporter.IsVersionAtLeast(minimalVersion))
            {
                string message = String.Format(REX.DReinfColumn.Resources.Strings.Texts.RobotVersionInfo(), minimalVersion, exporter.RobotVersion);
                extension.SetCreateFail(message);
                return;
            }


            // The active column's UniqueId is the key under which extension data is loaded here
            // and saved at the end of OnRun.
            RobotOM.IRConcrColumn column = (RobotOM.IRConcrColumn)exporter.FindActiveColumn();
            this.HostDataLoaded = extension.Robot.Parameters.LoadFromHost(column.UniqueId, DataOperationType.Data);
            // The settings object is created before WriteRCadSettings, which reads the context
            // into it and writes it back.
            reinfSettings = new RobotReinfSettings();
            this.WriteRCadSettings(extension);
        }

        /// <summary>
        /// Copies the section geometry from the extension data onto the Robot column. A null column
        /// writes nothing. Any exception is logged and swallowed, so dimensions set before the
        /// failing call stay on the column.
        /// </summary>
        private void WriteGeometryToColumn(RobotOM.IRConcrColumn column)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
            if (column != null)
            {
                try
                {
                    // The column's element count follows the number of entries in IdentData.
                    column.NumberOfElements = extension.GetExtensionData().IdentData.Count;

                    // Floor thickness is H_slab and the clear height is Height minus H_slab. For
                    // example, Height 3.0 and H_slab 0.2 give 2.8. The beam thickness and the
                    // CutACH1 dimension both get Height minus H_beam, so H_beam 0.5 gives 2.5.
                    column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_FloorTh, extension.GetExtensionData().Geometry.H_slab);
                    column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_H, extension.GetExtensionData().Geometry.Height - extension.GetExtensionData().Geometry.H_slab);
                    column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_BeamTh, extension.GetExtensionData().Geometry.Height - extension.GetExtensionData().Geometry.H_beam);
                    column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_CutACH1, extension.GetExtensionData().Geometry.Height - extension.GetExtensionData().Geometry.H_beam);

                    // SectType is stored as an int and compared against the cast REXSectionType
                    // values. A type not listed here leaves the column's section kind and plan
                    // dimensions unchanged.
                    switch (extension.GetExtensionData().Geometry.SectType)
                    {
                        case (int)REXSectionType.RECTANGLE:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_RECT;
                            // Rectangles write width and height, plus whether each dimension is
                            // fixed.
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_B, extension.GetExtensionData().Geometry.B);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_HALF_H, extension.GetExtensionData().Geometry.H);

                            column.Geometry.set_DimIsFixed(RobotOM.IRConcrColumnDimensionType.I_CD_CC_B, extension.GetExtensionData().Geometry.B_fixed);
                            column.Geometry.set_DimIsFixed(RobotOM.IRConcrColumnDimensionType.I_CD_CC_HALF_H, extension.GetExtensionData().Geometry.H_fixed);

                            break;

                        case (int)REXSectionType.CIRCLE:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_CIRCLE;
                            // Round sections store a radius, but Robot takes a diameter, so Rad
                            // 0.25 is written as 0.5.
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_DIAM, 2 * extension.GetExtensionData().Geometry.Rad);

                            column.Geometry.set_DimIsFixed(RobotOM.IRConcrColumnDimensionType.I_CD_CC_DIAM, extension.GetExtensionData().Geometry.Rad_fixed);

                            break;

                        // The turned angle section is written as Robot's L section with all six
                        // plan dimensions. The unturned AngleSection below maps to the TEE kind
                        // with four.
                        case (int)REXSectionType.AngleSectionTurned:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_L;
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_B, extension.GetExtensionData().Geometry.B);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_HALF_H, extension.GetExtensionData().Geometry.H);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_D, extension.GetExtensionData().Geometry.h1);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_E, extension.GetExtensionData().Geometry.h2);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_C, extension.GetExtensionData().Geometry.l1);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_F, extension.GetExtensionData().Geometry.l2);
                            break;

                        case (int)REXSectionType.AngleSection:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_TEE;
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_B, extension.GetExtensionData().Geometry.B);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_HALF_H, extension.GetExtensionData().Geometry.H);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_D, extension.GetExtensionData().Geometry.h1);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_C, extension.GetExtensionData().Geometry.l1);
                            break;

                        case (int)REXSectionType.ISection:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_I;
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_B, extension.GetExtensionData().Geometry.B);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_HALF_H, extension.GetExtensionData().Geometry.H);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_D, extension.GetExtensionData().Geometry.h1);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_E, extension.GetExtensionData().Geometry.h2);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_C, extension.GetExtensionData().Geometry.l1);
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_F, extension.GetExtensionData().Geometry.l2);

                            break;

                        case (int)REXSectionType.RingSection:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_TUBE;
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_DIAM, 2 * extension.GetExtensionData().Geometry.Rad);
                            // Tube sections also pass BarCount as the polygon count, next to the
                            // doubled radius.
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_N_POLYGON, extension.GetExtensionData().Geometry.BarCount);

                            column.Geometry.set_DimIsFixed(RobotOM.IRConcrColumnDimensionType.I_CD_CC_DIAM, extension.GetExtensionData().Geometry.Rad_fixed);

                            break;

                        case (int)REXSectionType.SquareSection:
                            // Square and hexagon sections take the doubled radius only, and set no
                            // fixed flag.
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_SQUARE;
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_DIAM, 2 * extension.GetExtensionData().Geometry.Rad);
                            break;

                        case (int)REXSectionType.HexagonSection:
                            column.Geometry.Section = RobotOM.IRConcrColumnSectionType.I_CST_CC_HEXAGON;
                            column.Geometry.set_Dim(RobotOM.IRConcrColumnDimensionType.I_CD_CC_DIAM, 2 * extension.GetExtensionData().Geometry.Rad);
                            break;
                    }
                }
                catch (Exception ex)
                {
                    // Writes a blank line first, then the error entry with the exception.
                    Logging.Logger.Write("");
                    Logging.Logger.Write(Logging.Logger.LogSeverity.Error, "RSA: RCT column geometry definition exception!: ", ex);
                }
            }
        }

        /// <summary>
        /// Turns the calculated reinforcement into extension data and places each bar through the
        /// rebar placer. Nodes become Bars, Parts become Stirrups, Edges become ExtraBars and Cells
        /// become Zones, each kept in array order. OnRun later reads these lists by the same
        /// indices. The method returns true whenever it finishes without throwing.
        /// </summary>
        private bool StoreHostBars(SectionModels.SectionData reinforcement, RebarData.BarLayout layout, string directory, string databaseName, string shapeLibraryName)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();

            // The family converter only reads the bar database. It is closed at the end, together
            // with the placer's release.
            REXFamilyConverter converter = new REXFamilyConverter();
            converter.Settings.DatabaseAccess = EDBAccess.Read;

            // One bar-type description is reused for all groups. Only its Steel and BarSize
            // change, at the first element of each group.
            REXRebarBarTypeDescription description = new REXRebarBarTypeDescription(databaseName);
            description.Directory = directory;
            RebarPlacement.RebarPlacer placer = new RebarPlacement.RebarPlacer(shapeLibraryName, directory);

            // These hold the bar type and hooks of the current group and carry over from its first
            // element to all later ones.
            REXFamilyType_RebarBarType barType = null;
            REXFamilyType_RebarHook startHook = null;
            REXFamilyType_RebarHook endHook = null;

            RebarModel.BarSet barSet = null;
            GroupedUnitModel.RebarBend bend = null;

            if (reinforcement.Nodes != null)
            {
                // Each placement gets the label of the bar placed just before it. The value starts
                // empty in every group, so the first bar of a group always gets "".
                string prevLongName = "";
                for (int i = 0; i < reinforcement.Nodes.Length; i++)
                {
                    RebarBars.RebarBar barFromHost = new RebarBars.RebarBar(reinforcement.Nodes[i]);
                    
                    RebarGeometry.PointPattern pattern = barFromHost.GetShapeData();

                    // The bar type is looked up only for the first bar, and every later bar in
                    // this group reuses its steel, size and family type.
                    if (i == 0)
                    {
                        // The bar's shape variant selects the layout segment, so Variant must be
                        // 0, 1 or 2 or the array index throws. The segment's DefaultValue supplies
                        // the bar size.
                        barSet = layout.Segments[pattern.Variant].DefaultValue as RebarModel.BarSet;
                        // Main longitudinal bars take their steel from TopBarSelected. Edge bars
                        // below use BottomBarSelected and stirrups use BarLayout.MainBar.
                        bend = data.SectionParams.TopBarSelected;

                        description.Steel = bend.GetMaterial().GetName();
                        description.BarSize = barSet.GetValue();

                        REXFamilyType type = converter.GetFamily(description, EElementType.RebarBarType, EMaterial.Reinforced, ECategoryType.Rebar);
                        barType = type as REXFamilyType_RebarBarType;
                        // The hook objects are new for each group and are set up per bar by
                        // ConfigureRebarHooks before placing.
                        startHook = new REXFamilyType_RebarHook();
                        endHook = new REXFamilyType_RebarHook();
                    }

                    placer.ConfigureRebarHooks(barFromHost, startHook, endHook);

                    placer.PlaceRebarWithHooksAndTag(barFromHost, barType, startHook, endHook, prevLongName);

                    // OnRun reads Bars()[i] for i below NodeCount, so this order and count must
                    // match the calculation result.
                    data.AddedBars.Bars().Add(barFromHost);
                    prevLongName = barFromHost.Label;
                }
            }

            if (reinforcement.Parts != null)
            {
                string prevLongName = "";
                for (int i = 0; i < reinforcement.Parts.Length; i++)
                {
                    Stirrups.StirrupShape stirrup = new Stirrups.StirrupShape(reinforcement.Parts[i]);
                    GeometryModel.GeometryState state = stirrup.GetGeometryState();

                    if (i == 0)
                    {
                        // Stirrups select their segment by the geometry state's Kind rather than
                        // by a shape variant.
                        barSet = layout.Segments[state.Kind].DefaultValue as RebarModel.BarSet;
                        bend = data.BarLayout.MainBar;

                        description.Steel = bend.GetMaterial().GetName();
                        description.BarSize = barSet.GetValue();

                        REXFamilyType type = converter.GetFamily(description, EElementType.RebarBarType, EMaterial.Reinforced, ECategoryType.Rebar);
                        barType = type as REXFamilyType_RebarBarType;
                        startHook = new REXFamilyType_RebarHook();
                        endHook = new REXFamilyType_RebarHook();
                    }

                    placer.ConfigureStirrupHooks(stirrup, startHook, endHook);
                    // The final flag is true for every bar layout type except 3.
                    placer.PlaceBarWithHooksAndTagFlag(stirrup, barType, startHook, endHook, prevLongName, !(extension.GetExtensionData().BarLayout.LayoutType == 3));

                    // A stirrup on a circular section that comes back without a mark is named
                    // RoundStirrup and given its own dimensions. A = (Rad - EdgeDistance) * 2 -
                    // OriginX, so Rad 0.3, EdgeDistance 0.04 and OriginX 0.02 give 0.5; B is set
                    // to 0.5. OnRun looks for this mark to reposition the bar.
                    if (stirrup.Mark == "" && data.Geometry.SectType == (int)REXSectionType.CIRCLE)
                    {
                        stirrup.Mark = "RoundStirrup";
                        stirrup.Dimensions.A = (data.Geometry.Rad - data.BarLayout.EdgeDistance) * 2 - reinforcement.Parts[i].OriginX;
                        stirrup.Dimensions.B = 0.5;
                    }

                    data.AddedBars.Stirrups().Add(stirrup);
                    // The mark is taken after the rename above, so the next stirrup sees
                    // RoundStirrup as its predecessor.
                    prevLongName = stirrup.Mark;
                }

            }

            if (reinforcement.Edges != null)
            {
                string prevLongName = "";
                for (int i = 0; i < reinforcement.Edges.Length; i++)
                {
                    RebarBars.RebarBar barFromHost = new RebarBars.RebarBar(reinforcement.Edges[i]);

                    RebarGeometry.PointPattern pattern = barFromHost.GetShapeData();

                    if (i == 0)
                    {
                        barSet = layout.Segments[pattern.Variant].DefaultValue as RebarModel.BarSet;
                        bend = data.SectionParams.BottomBarSelected;

                        description.Steel = bend.GetMaterial().GetName();
                        description.BarSize = barSet.GetValue();

                        REXFamilyType type = converter.GetFamily(description, EElementType.RebarBarType, EMaterial.Reinforced, ECategoryType.Rebar);
                        barType = type as REXFamilyType_RebarBarType;
                        startHook = new REXFamilyType_RebarHook();
                        endHook = new REXFamilyType_RebarHook();
                    }

                    placer.ConfigureRebarHooks(barFromHost, startHook, endHook);

                    placer.PlaceRebarWithHooksAndTag(barFromHost, barType, startHook, endHook, prevLongName);

                    // Edge bars go to ExtraBars. OnRun exports them with a separate subtype.
                    data.AddedBars.ExtraBars().Add(barFromHost);
                    prevLongName = barFromHost.Label;
                }
            }

            // Stirrup zones
            if (reinforcement.Cells != null)
            {
                for (int i = 0; i < reinforcement.Cells.Length; i++)
                {
                    // Each cell becomes one stirrup zone, without bar-type lookup or placement.
                    App.Zoning.ZoneLayout zone = new App.Zoning.ZoneLayout(reinforcement.Cells[i]);
                    data.AddedBars.Zones().Add(zone);
                }
            }
            converter.Close();
            placer.Release();
            return true;
        }

        /// <summary>
        /// Picks the pair of stirrup indices for the section. Rectangles choose by orientation, and
        /// Basic and Double give the same pair. Circles and both angle sections have fixed pairs.
        /// Any other section type, or a rectangle with an orientation not listed, leaves Indices as
        /// it was. SectionType and Orientation must already be set, which SetSectionGeometry and
        /// SetStirrups do before the call.
        /// </summary>
        private void SetStirrupIndices(ref Sections.SectionData sectionData)
        {
            switch (sectionData.SectionType)
            {
                case REXSectionType.RECTANGLE:
                    switch (sectionData.Orientation)
                    {
                        case App.Steps.StepKind.Basic:
                            sectionData.Indices = new int[] { 3, 1 };
                            break;
                        case App.Steps.StepKind.Crossed:
                            sectionData.Indices = new int[] { 1, 3 };
                            break;
                        case App.Steps.StepKind.Double:
                            sectionData.Indices = new int[] { 3, 1 };
                            break;
                        case App.Steps.StepKind.Review:
                            sectionData.Indices = new int[] { 4, 2 };
                            break;
                    }
                    break;
                case REXSectionType.CIRCLE:
                    sectionData.Indices = new int[] { 8, 6 };
                    break;

                case REXSectionType.AngleSection:
                    sectionData.Indices = new int[] { 1, 5 };
                    break;

                case REXSectionType.AngleSectionTurned:
                    sectionData.Indices = new int[] { 2, 8 };
                    break;
            }
        }

        #endregion

        #region Local Methods
        
        /// <summary>
        /// Builds the reinforcement of the column and exports it.
        /// </summary>
        void App.Dialogs.IDialogHandler.OnRun()
        {
            // The wait cursor is disposed on every exit from the run, including the early returns
            // for geometry-only runs and RCad.
            using (WaitCursor cursor = new WaitCursor())
            {
                ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
                // This exporter is tied to the running Robot application and to the shared
                // settings object it will export with.
                RobotRebarExport.RobotRebarExporter exporter = new RobotRebarExport.RobotRebarExporter((RobotOM.RobotApplication)ThisExtension.Robot.RobotApplication, reinfSettings);

                string codeName = "";
                // The code name returned here becomes the grade and standard in SetMaterialData.
                RobotOM.IRConcrColumn column = (RobotOM.IRConcrColumn)exporter.FindActiveColumnWithLevel(out codeName);

                ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();

                // In geometry-definition mode, or after the user chose stored geometry, valid
                // geometry is written to the column first. A pure geometry-definition run stops
                // there. Otherwise the column geometry is read back into the data, so the
                // calculation uses what the column now holds.
                if (extension.IsGeometryDefinition() || this.ResetGeometry)
                {
                    if (extension.ValidateGeometryControl()) { this.WriteGeometryToColumn(column); }
                    if (extension.IsGeometryDefinition()) { return; }
                    ColumnReinforcement.ColumnReinforcementHelper.FillGeometry(column.Geometry, data.Geometry);
                }

                // Outside RCad the previously added bars are cleared, because StoreHostBars
                // appends to these lists and OnRun indexes them from zero.
                if (extension.ExtensionContext.Control.RunContext != "RCad")
                {
                    data.AddedBars.Reset();
                }

                // Diameters table
                foreach (RebarModel.BarSet barSet in data.TopBarSet.Sections())
                {
                    // Every section diameter of TopBarSet is appended to both diameter lists, in
                    // the same order.
                    reinfSettings.REXdiams.Add(barSet.Diameter());
                    reinfSettings.ROBOTdiams.Add(barSet.Diameter());
                }

                // Longitudinal steel comes from TopBarSelected and transverse steel from
                // BarLayout.MainBar, matching the materials used in SetLongitudinalBars and
                // SetStirrups.
                reinfSettings.LongSteelName = data.SectionParams.TopBarSelected.GetMaterial().GetName();
                reinfSettings.TranSteelName = data.BarLayout.MainBar.GetMaterial().GetName();

                // Without an active column nothing is calculated, exported or saved, and no
                // message is shown.
                if (column != null)
                {
                    try
                    {
                        bool isIronPython = false;
                        int barStarts = 0;

                        // Calculation object
                        ColumnReinforcement.ColumnReinforcementBuilder reinforcementCalculator = new ColumnReinforcement.ColumnReinforcementBuilder();

                        // Physical sizes of the column
                        Sections.SectionData sectionData = new Sections.SectionData();

                        // Table for reinforcement
                        RebarData.BarLayout layout = new RebarData.BarLayout();
                        // Three empty records, one per bar family, filled in place by the three
                        // Set methods through the shared array.
                        layout.Segments = new ParameterValues.ParameterRecord[] { new ParameterValues.ParameterRecord(), new ParameterValues.ParameterRecord(), new ParameterValues.ParameterRecord() };

                        // With barStarts at 0 these become 0, 1 and 2.
                        sectionData.RowCount = barStarts;
                        sectionData.ColumnCount = barStarts + 1;
                        sectionData.Priority = barStarts + 2;

                        // Bar database
                        RebarBendCalc.BendDiameterCalculator bendCalculator = new RebarBendCalc.BendDiameterCalculator();
                        // The steel database is loaded from the column's bar database path. Each
                        // ribbed flag is the negation of IsPlainSteel for the matching steel name.
                        bendCalculator.LoadSteel(column.Steel.BarsDatabasePath);

                        reinfSettings.IsFreezed = column.Reinforcement.IsFrozen;
                        reinfSettings.IsLongSteelRibbed = !bendCalculator.IsPlainSteel(reinfSettings.LongSteelName);
                        reinfSettings.IsTranSteelRibbed = !bendCalculator.IsPlainSteel(reinfSettings.TranSteelName);

                        SectionModels.SectionData result = default(SectionModels.SectionData);

                        // Get the physical sizes of column
                        this.SetSectionGeometry(ref sectionData);

                        // SetSectionGeometry must run before the bar methods because
                        // SetLongitudinalBars tests the section type. The bottom reference gets
                        // true as its last argument whenever the data's source program is anything
                        // but RSA.
                        extension.GetExtensionData().ApplyBottomReference(extension, sectionData, !(extension.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.RSA));

                        // Longitudinal reinforcement
                        this.SetLongitudinalBars(ref sectionData, ref layout, bendCalculator, this.reinfSettings.IsLongSteelRibbed);

                        // Side bars
                        SetSecondaryBars(ref sectionData, ref layout, bendCalculator, this.reinfSettings.IsLongSteelRibbed);
                        // Stirrups
                        SetStirrups(ref sectionData, ref layout, bendCalculator, this.reinfSettings.IsTranSteelRibbed);

                        // SetLongitudinalBars sets Orientation and Geometry, and SetStirrups then
                        // overwrites both from the bar layout. The calculation therefore sees the
                        // stirrup values, because that call comes last.
                        result = reinforcementCalculator.Calculate(ref sectionData, layout);

                        // The parametric-bars flag reflects the column's reinforcement as it is
                        // before this run exports anything.
                        extension.GetExtensionData().AddedBars.SetHasParametricBars(RobotRebarExport.RobotRebarExporter.HasParametricBars(column.Reinforcement));
                        // Must follow SetSectionGeometry, because SetMaterialData copies
                        // ShearModulus, which holds the column height.
                        SetMaterialData(ref sectionData, codeName);

                        // Run the editor in RCad
                        if (RunInRCad(sectionData, this.reinfSettings, result, extension))
                        {
                            // RCad has taken over the result, so the progress window is hidden and
                            // nothing is stored, exported or saved to the host.
                            extension.System.SystemBase.Tools.Prograss.Hide();
                            return;
                        }

                        // Store the generated bars in the extension data
                        StoreHostBars(result,
                                    layout,
                                    GetDirectory(column.Steel.BarsDatabasePath),
                                    exporter.GetDatabaseName(),
                                    exporter.GetShapeLibraryName());

                        // Transformation to the host
                        TransformDbl transform = new TransformDbl();

                        // The bar's local X axis is mapped onto the global Z direction. The origin
                        // and the other two axes depend on the section.
                        transform.BasisX = new double[] { 0, 0, 1 };

                        switch (sectionData.SectionType)
                        {
                            case REXSectionType.CIRCLE:
                                // Circular sections move the origin by minus the radius on both
                                // plan axes; Rad 0.25 gives (-0.25, -0.25, 0).
                                transform.Origin = new double[] { -data.Geometry.Rad, -data.Geometry.Rad, 0 };
                                transform.BasisY = new double[] { 1, 0, 0 };
                                transform.BasisZ = new double[] { 0, 1, 0 };

                                break;

                            case REXSectionType.AngleSectionTurned:
                                // The turned angle section moves the origin by plus half the width
                                // and height and reverses both plan axes.
                                transform.Origin = new double[] { 0.5 * data.Geometry.B, 0.5 * data.Geometry.H, 0 };
                                transform.BasisY = new double[] { -1, 0, 0 };
                                transform.BasisZ = new double[] { 0, -1, 0 };
                                break;

                            default:
                                // All other sections are centred by moving half the width and
                                // height in the negative direction; B 0.4 and H 0.6 give (-0.2,
                                // -0.3, 0).
                                transform.Origin = new double[] { -0.5 * data.Geometry.B, -0.5 * data.Geometry.H, 0 };
                                transform.BasisY = new double[] { 1, 0, 0 };
                                transform.BasisZ = new double[] { 0, 1, 0 };
                                break;
                        }

                        // One shape builder with the exporter's shape code and this transform
                        // builds every host bar below.
                        RebarDetailing.RebarShapeBuilder shapeBuilder = new RebarDetailing.RebarShapeBuilder(exporter.GetShapeCode(), transform);
                        List<RebarShapeLoad.RebarShape2> hostBars = new List<RebarShapeLoad.RebarShape2>();
                        List<RebarShapeLoad.RebarShape2> hostTrans = new List<RebarShapeLoad.RebarShape2>();

                        // These lists were filled by StoreHostBars in this run, so index i matches
                        // element i of the calculation result.
                        ReinforcedColumn.ColumnReinforcementData.AddedReinforcement addedBars = ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension).GetExtensionData().AddedBars;

                        // Host longitudinal bars
                        if (result.NodeCount > 0)
                        {
                            // for each bar
                            for (int i = 0; i < result.NodeCount; i++)
                            {
                                // get new bar from the table
                                RebarShapeLoad.RebarShape2 bar = shapeBuilder.CreateBeamBarShape(addedBars.Bars()[i]);

                                // add to the collection
                                hostBars.Add(bar);
                            }
                        }

                        // Host side bars
                        if (result.EdgeCount > 0)
                        {
                            // for each bar
                            for (int i = 0; i < result.EdgeCount; i++)
                            {
                                // get new bar from the table
                                RebarShapeLoad.RebarShape2 bar = shapeBuilder.CreateBeamBarShape(addedBars.ExtraBars()[i]);
                                // Side bars are built like the longitudinal bars and differ only
                                // by this subtype value, and both go into hostBars.
                                bar.SetBarSubType((butl.IRCBarSubType)8192);

                                // add to the collection
                                hostBars.Add(bar);
                            }
                        }

                        // Host transverse bars
                        if (result.PartCount > 0)
                        {
                            // for each bar
                            for (int i = 0; i < result.PartCount; i++)
                            {
                                // get new bar from the table
                                RebarShapeLoad.RebarShape2 bar = shapeBuilder.CreateBarShape(addedBars.Stirrups()[i]);
                                // Stirrups get explicit type and subtype values before their group
                                // positions are added.
                                bar.SetBarType((butl.IRCBarType)2);
                                bar.SetBarSubType((butl.IRCBarSubType)0);

                                // Stirrup i is paired with cell i of the result, so Cells must
                                // hold at least PartCount entries.
                                shapeBuilder.AppendBarGroupsByList(bar, result.Cells[i], true);


                                // round stirrups are placed in the column's coordinates
                                if (bar.GetShapeCode2() == "RoundStirrup")
                                {
                                    // Round stirrups are turned to the column's Y direction. Each
                                    // position is then moved to Y = Rad and Z = 2 * Rad -
                                    // EdgeDistance - diameter / 2; Rad 0.3, EdgeDistance 0.04 and
                                    // a 0.01 bar give Z = 0.555.
                                    bar.SetDirectionY(new RobotGeometry.RobotPoint(0, 1, 0));

                                    foreach (RobotGeometry.RobotPoint point in bar.Positions)
                                    {
                                        point.SetY(data.Geometry.Rad);
                                        point.SetZ(2 * data.Geometry.Rad - data.BarLayout.EdgeDistance - bar.GetDiameter() * 0.5);
                                    }
                                }

                                // add to the collection
                                hostTrans.Add(bar);
                            }
                        }

                        // These cast references are passed by ref to both export calls.
                        var reinforcement = column.Reinforcement as butl.RCReinforcement;
                        var steel = column.Steel as butl.RCSteel;

                        // After stored data was loaded, all existing reinforcement is removed
                        // first. The stored secondary reinforcement is then rebuilt with the same
                        // transform and exported in Alternate mode, ahead of the new bars.
                        if (DataLoaded)
                        {
                            reinforcement.RemoveAll();
                            List<RebarShapeLoad.RebarShape2> bars = new List<RebarShapeLoad.RebarShape2>();
                            List<RebarShapeLoad.RebarShape2> stirrups = new List<RebarShapeLoad.RebarShape2>();

                            ReinforcedColumn.ColumnReinforcementData.ReinforcementSet secondaryReinf = ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension).GetExtensionData().SecondaryReinf;
                            
                            //For all bars
                            if (secondaryReinf.Bars().Count > 0)
                            {
                                //for each bar
                                for (int i = 0; i < secondaryReinf.Bars().Count; i++)
                                {
                                    //get new bar from the table
                                    RebarShapeLoad.RebarShape2 bar = shapeBuilder.CreateBeamBarShape(secondaryReinf.Bars()[i]);
                                    //add to the collection
                                    bars.Add(bar);
                                }
                            }

                            if (secondaryReinf.Stirrups().Count > 0)
                            {
                                for (int i = 0; i < secondaryReinf.Stirrups().Count; i++)
                                {
                                    RebarShapeLoad.RebarShape2 bar = shapeBuilder.CreateBarShape(secondaryReinf.Stirrups()[i]);
                                    stirrups.Add(bar);
                                }
                            }

                            // isIronPython is false here, so the progress tool is passed to the
                            // exporter.
                            exporter.ApplyReinforcementMode(ref reinforcement, ref steel, ref bars, ref stirrups, isIronPython ? null : extension.System.SystemBase.Tools.Prograss, RobotRebarExport.RobotRebarExporter.ExportMode.Alternate);
                        }

                        // New bars replace the parametric ones unless the column both has
                        // parametric bars and is frozen. In that case its reinforcement is kept as
                        // it is.
                        if (!RobotRebarExport.RobotRebarExporter.HasParametricBars(column.Reinforcement) || !column.Reinforcement.IsFrozen)
                        {
                            //Remove original reinforcement elements
                            column.Reinforcement.RemoveParametric();

                            exporter.ApplyReinforcementMode(ref reinforcement, ref steel, ref hostBars, ref hostTrans, isIronPython ? null : extension.System.SystemBase.Tools.Prograss, RobotRebarExport.RobotRebarExporter.ExportMode.Standard);
                        }

                        // Change the source program
                        extension.GetExtensionData().SourceProgram = REX.DReinfColumn.eSourceProgram.RSA;

                        // The material name is set from the code name of the active theoretical RC
                        // reinforcement code. The data is then saved under the column's UniqueId,
                        // the same key OnCreate loads from.
                        extension.GetExtensionData().MaterialName = exporter.GetCodeName(((RobotOM.RobotApplication)ThisExtension.Robot.RobotApplication).Project.Preferences.GetActiveCodeNumber(RobotOM.IRobotCodeType.I_CT_RC_THEORETICAL_REINF));

                        //Save
                        extension.Robot.Parameters.SaveToHost(column.UniqueId, DataOperationType.Data);
                    }
                    catch (Exception ex)
                    {
                        // Any exception ends the run after logging. Changes already made to the
                        // column are not rolled back here.
                        Logging.Logger.Write("");
                        Logging.Logger.Write(Logging.Logger.LogSeverity.Error, "Reinforcement export exception!: ", ex);
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Sets dialogs of interface.
        /// </summary>
        void App.Dialogs.IDialogHandler.OnSetDialogs()
        {
            // Fills the extension data from the active column before the dialogs are shown:
            // defaults first, then column info and geometry, then bar data, steel, result tables,
            // units and validation.
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
            RobotRebarExport.RobotRebarExporter exporter = new RobotRebarExport.RobotRebarExporter();

            RobotOM.IRConcrColumn column = (RobotOM.IRConcrColumn)exporter.FindActiveColumn();

            // Physical sizes of column
            data.Geometry.SetDefault(Autodesk.REX.Common.REXInterfaceType.COLUMN, ThisApplication.Context2.Engine.Units.UnitsSystem); 

            // Column info and geometry are read after the defaults are set, so the column's values
            // replace the defaults.
            ColumnReinforcement.ColumnReinforcementHelper.CopyColumnInfo(column, extension.GetExtensionData());

            ColumnReinforcement.ColumnReinforcementHelper.FillGeometry(column.Geometry, data.Geometry);

            // The column's cover becomes the edge distance only when nothing was loaded from the
            // host, so a stored edge distance survives.
            if (!HostDataLoaded)
            {
                data.BarLayout.EdgeDistance = column.CalculationOptions.Cover;
            }

            // The bar set lists are passed by ref to be filled from the column's concrete and
            // design settings in the current units.
            ReinforcedColumn.ColumnReinforcementData.ElementLists elementLists = data.TopBarSet;

            // Concrete settings and design/ constructional settings.
            ColumnReinforcement.ColumnReinforcementHelper.BuildReinforcementData(column, ref elementLists, ThisExtension.Units);

            // Steel settings
            ColumnReinforcement.ColumnReinforcementHelper.ApplyReinforcement(exporter, data.SecondaryReinf);

            // Combination
            data.ResultSet.Rows.Clear();
            // Rows are cleared first because LoadResultsTables fills the result set, whose row
            // count then turns the arbitrary layout on or off.
            data.LoadResultsTables(REX.DReinfColumn.Resources.Strings.Texts.StandardBar(), REX.DReinfColumn.Resources.Strings.Texts.StirrupTie());

            extension.SetHasArbitraryLayout(data.ResultSet.Rows.Count > 0);

            extension.ToggleArbitraryLayout(extension.HasArbitraryLayout());

            //Define values in textboxes
            data.SetDefaults();

            extension.GetExtensionData().StateBlock.Validate();

            // Units are applied to the section parameters with the column's longitudinal steel
            // name, and to the bar layout with its transverse steel name.
            extension.GetExtensionData().SectionParams.ApplyUnits(Autodesk.REX.Common.REXInterfaceType.COLUMN, ThisApplication.Context2.Engine.Units.UnitsSystem, column.Steel.get_SelectedName(RobotOM.IRConcrSteelType.I_CST_CC_LONGITUDINAL));

            extension.GetExtensionData().BarLayout.ApplyUnits(Autodesk.REX.Common.REXInterfaceType.COLUMN, ThisApplication.Context2.Engine.Units.UnitsSystem, column.Steel.get_SelectedName(RobotOM.IRConcrSteelType.I_CST_CC_TRANSVERSAL));

            data.SetExtended(true);

            // The bar database name stored here is what OnDataLoaded compares against when data is
            // reopened.
            extension.GetExtensionData().SectionName = exporter.GetDatabaseName();
        }

        /// <summary>
        /// Fills the side-bar part of the section description and layout record 1. Cover depth is
        /// CoverEnd times a bar diameter. The record holds diameter, hook angles in rounded
        /// degrees, steel name and bend and hook lengths from the calculator.
        /// </summary>
        private void SetSecondaryBars(ref Sections.SectionData sectionData, ref RebarData.BarLayout layout, RebarBendCalc.BendDiameterCalculator calculator, bool ribbed)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
            data.SectionParams.BottomBarSelected.GetMaterial();
            sectionData.Shape = (App.Roles.RoleKind)data.SectionParams.BarShape;
            sectionData.Spacing = data.SectionParams.SpacingStart;
            sectionData.Width = data.SectionParams.SpacingEnd;
            sectionData.Height = data.SectionParams.SpacingMiddle;
            // Familly and Language shapes measure the cover with the top diameter, and all other
            // shapes with the bottom one; CoverEnd 1.5 and a 0.02 diameter give 0.03.
            if (sectionData.Shape == App.Roles.RoleKind.Familly || sectionData.Shape == App.Roles.RoleKind.Language)
            {
                sectionData.CoverDepth = data.SectionParams.CoverEnd * data.SectionParams.TopDiameter.Diameter();
            }
            else
            {
                sectionData.CoverDepth = data.SectionParams.CoverEnd * data.SectionParams.BottomDiameter.Diameter();
            }

            // records is the same array as layout.Segments, so writing through it fills the layout
            // passed in.
            ParameterValues.ParameterRecord[] records = layout.Segments;
            records[1].LowerBound = data.SectionParams.BottomDiameter.Diameter();
            records[1].Precision = BarAngles.AngleUtils.ToDegreesRounded(data.SectionParams.MountPreset.GetAngle());
            records[1].Order = BarAngles.AngleUtils.ToDegreesRounded(data.SectionParams.TiePreset.GetAngle());
            records[1].Name = data.SectionParams.BottomBarSelected.GetMaterial().GetName();
            records[1].DefaultValue = data.SectionParams.BottomDiameter;
            records[1].CurrentValue = data.SectionParams.MountPreset;
            records[1].LimitValue = data.SectionParams.TiePreset;
            // Bend, simple-bend and hook lengths all use the first hook angle, while Weight uses
            // the hook length at the second angle.
            records[1].UpperBound = calculator.GetBendLength(records[1].Name, ribbed, records[1].LowerBound, records[1].Precision);
            records[1].Tolerance = calculator.GetSimpleBendLength(records[1].Name, ribbed, records[1].LowerBound, records[1].Precision);
            records[1].Scale = calculator.GetHookLength(records[1].Name, ribbed, records[1].LowerBound, records[1].Precision);
            records[1].Weight = calculator.GetHookLength(records[1].Name, ribbed, records[1].LowerBound, records[1].Order);
        }

        /// <summary>
        /// Fills the stirrup part of the section description and layout record 2, using the
        /// transverse steel, the stirrup bend and hook lengths, and the two stirrup hook angles.
        /// </summary>
        private void SetStirrups(ref Sections.SectionData sectionData, ref RebarData.BarLayout layout, RebarBendCalc.BendDiameterCalculator calculator, bool ribbed)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
            data.BarLayout.MainBar.GetMaterial();
            // This overwrites the Basic orientation set by SetLongitudinalBars; the bar layout's
            // LayoutType value is cast straight to the step kind.
            sectionData.Orientation = (App.Steps.StepKind)data.BarLayout.LayoutType;
            // The same edge distance is copied into three fields of the section description.
            sectionData.Inertia = data.BarLayout.EdgeDistance;
            sectionData.InertiaY = data.BarLayout.EdgeDistance;
            sectionData.TorsionConstant = extension.GetExtensionData().BarLayout.EdgeDistance;
            sectionData.ShearArea = data.BarLayout.TieOffset;
            sectionData.Geometry = (App.SortOrders.SortOrder)data.BarLayout.SurfaceType;
            sectionData.OffsetX = data.BarLayout.RegularSpacing;
            sectionData.OffsetY = data.BarLayout.DenseSpacing;
            sectionData.OffsetZ = data.BarLayout.DenseZoneLength;
            sectionData.IsHollow = data.BarLayout.UseBeamDepth;
            sectionData.IsLocked = data.BarLayout.SecondaryOption;
            // Indices are chosen only after Orientation is set above, since rectangles depend on
            // it.
            SetStirrupIndices(ref sectionData);

            ParameterValues.ParameterRecord[] records = layout.Segments;
            records[2].LowerBound = data.BarLayout.MainBarSet.Diameter();
            records[2].Precision = BarAngles.AngleUtils.ToDegreesRounded(data.BarLayout.FirstStirrupHook.GetAngle());
            records[2].Order = BarAngles.AngleUtils.ToDegreesRounded(data.BarLayout.SecondStirrupHook.GetAngle());
            records[2].Name = data.BarLayout.MainBar.GetMaterial().GetName();
            records[2].DefaultValue = data.BarLayout.MainBarSet;
            records[2].CurrentValue = data.BarLayout.GetFirstHook();
            records[2].LimitValue = data.BarLayout.GetSecondHook();
            // UpperBound and Tolerance use the same stirrup bend length call. Scale and Weight
            // take the stirrup hook length at the first and second hook angle.
            records[2].UpperBound = calculator.GetStirrupBendLength(records[2].Name, ribbed, records[2].LowerBound, records[2].Precision);
            records[2].Tolerance = calculator.GetStirrupBendLength(records[2].Name, ribbed, records[2].LowerBound, records[2].Precision);
            records[2].Scale = calculator.GetStirrupHookLength(records[2].Name, ribbed, records[2].LowerBound, records[2].Precision);
            records[2].Weight = calculator.GetStirrupHookLength(records[2].Name, ribbed, records[2].LowerBound, records[2].Order);
        }

        /// <summary>
        /// Sets the default orientation and sort order, the number of longitudinal bars per layer
        /// or side, and layout record 0 with the longitudinal steel's bend and hook data.
        /// </summary>
        private void SetLongitudinalBars(ref Sections.SectionData sectionData, ref RebarData.BarLayout layout, RebarBendCalc.BendDiameterCalculator calculator, bool ribbed)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
            sectionData.Orientation = App.Steps.StepKind.Basic;
            sectionData.Geometry = App.SortOrders.SortOrder.Ascending;
            data.SectionParams.TopBarSelected.GetMaterial();

            if (sectionData.SectionType == REXSectionType.CIRCLE)
            {
                // A circle uses one layer whose bar count is CoverBottom cast to int, which
                // truncates; 7.9 gives 7.
                sectionData.LayerIndices = new int[] { (int)extension.GetExtensionData().SectionParams.CoverBottom };
            }
            else
            {
                // Other sections get at least two bars per side after truncation. CoverTop 1.0 and
                // CoverSide 4.0 give {4, 2, 4, 2}, in the order height side, width side, height
                // side, width side.
                int countB = Math.Max((int)extension.GetExtensionData().SectionParams.CoverTop, 2);
                int countH = Math.Max((int)extension.GetExtensionData().SectionParams.CoverSide, 2);
                sectionData.LayerIndices = new int[] { countH, countB, countH, countB };
            }

            // Record 0 follows the same pattern as record 1, but with the top diameter and the
            // top-bar and stirrup presets as the two hook angles.
            ParameterValues.ParameterRecord[] records = layout.Segments;
            records[0].LowerBound = data.SectionParams.TopDiameter.Diameter();
            records[0].Precision = BarAngles.AngleUtils.ToDegreesRounded(data.SectionParams.TopBarPreset.GetAngle());
            records[0].Order = BarAngles.AngleUtils.ToDegreesRounded(data.SectionParams.StirrupPreset.GetAngle());
            records[0].Name = data.SectionParams.TopBarSelected.GetMaterial().GetName();
            records[0].DefaultValue = data.SectionParams.TopDiameter;
            records[0].CurrentValue = data.SectionParams.TopBarPreset;
            records[0].LimitValue = data.SectionParams.StirrupPreset;
            records[0].UpperBound = calculator.GetBendLength(records[0].Name, ribbed, records[0].LowerBound, records[0].Precision);
            records[0].Tolerance = calculator.GetSimpleBendLength(records[0].Name, ribbed, records[0].LowerBound, records[0].Precision);
            records[0].Scale = calculator.GetHookLength(records[0].Name, ribbed, records[0].LowerBound, records[0].Precision);
            records[0].Weight = calculator.GetHookLength(records[0].Name, ribbed, records[0].LowerBound, records[0].Order);
        }

        /// <summary>
        /// Copies the section type and heights into the section description and marks it valid. It
        /// adds extra point data only for circles and the two angle sections. Any other section
        /// type leaves StressPoints and ThermalExpansion unset.
        /// </summary>
        private void SetSectionGeometry(ref Sections.SectionData sectionData)
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
            sectionData.SectionType = (REXSectionType)data.Geometry.SectType;
            sectionData.StrainValues = data.Geometry.Section;
            // Height goes into ShearModulus, which SetMaterialData later copies into
            // UltimateStrength.
            sectionData.ShearModulus = data.Geometry.Height;
            sectionData.ElasticModulus = data.Geometry.Rad;
            sectionData.Thickness = data.Geometry.H_beam;
            sectionData.Area = data.Geometry.H_slab;
            sectionData.IsValid = true;

            switch (data.Geometry.SectType)
            {
                case (int)REXSectionType.CIRCLE:
                    // Circles get a three-element array, which is all zeros as created.
                    sectionData.ThermalExpansion = new double[3];
                    break;

                case (int)REXSectionType.AngleSectionTurned:
                    // The turned angle gets eight lengths around its outline. B 0.6, H 0.5, h1
                    // 0.2, l1 0.2 and l2 0.15 give {0.3, 0.15, 0.2, 0.25, 0.2, 0.2, 0.3, 0.6}.
                    sectionData.StressPoints = new double[]
                    {
                        data.Geometry.H - data.Geometry.h1,
                        data.Geometry.l2,
                        data.Geometry.h1,
                        data.Geometry.B - data.Geometry.l1 - data.Geometry.l2,
                        data.Geometry.h1,
                        data.Geometry.l1,
                        data.Geometry.H - data.Geometry.h1,
                        data.Geometry.B
                    };
                    break;

                case (int)REXSectionType.AngleSection:
                    // The unturned angle gets six lengths. B 0.6, H 0.5, h1 0.2 and l1 0.2 give
                    // {0.5, 0.4, 0.2, 0.2, 0.3, 0.6}.
                    sectionData.StressPoints = new double[]
                    {
                        data.Geometry.H,
                        data.Geometry.B - data.Geometry.l1,
                        data.Geometry.h1,
                        data.Geometry.l1,
                        data.Geometry.H - data.Geometry.h1,
                        data.Geometry.B
                    };
                    break;
            }
        }

        private static bool IsSameSectionType(RobotOM.IRConcrColumnSectionType robotSection, REXSectionType sectionType)
        {
            // Converts the Robot section kind with the helper's mapping and compares it to the
            // given type.
            return sectionType == ColumnReinforcement.ColumnReinforcementHelper.ToSectionType(robotSection);
        }

        #region IDialogHandler Members

        void App.Dialogs.IDialogHandler.OnDataBack()
        {
        }

        /// <summary>
        /// Always reports success, since the handler keeps nothing that needs clearing.
        /// </summary>
        bool App.Dialogs.IDialogHandler.OnClear()
        {
            return true;
        }

        #endregion

        /// <summary>
        /// Reads the column data from the host after loading.
        /// </summary>
        bool App.Dialogs.IDialogHandler.OnDataLoaded(bool read)
        {
            // Checks stored data against the active column after loading. It returns false with a
            // warning when reading failed, when the bar database differs, or when the user keeps
            // the column's geometry but its section type differs. Only a full pass sets
            // DataLoaded.
            ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
            if (!read)
            {
                extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorLoadFilesData(), Autodesk.REX.Common.REXErrorLevel.Warning);
                return false;
            }

            RobotRebarExport.RobotRebarExporter exporter = new RobotRebarExport.RobotRebarExporter();

            ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();

            RobotOM.IRConcrColumn column = (RobotOM.IRConcrColumn)exporter.FindActiveColumn();

            // The current bar database name is compared with the SectionName stored by
            // OnSetDialogs.
            string settingsOrigin = exporter.GetDatabaseName();

            // The bar database must match the stored one
            if (data.SourceProgram != REX.DReinfColumn.eSourceProgram.RST && settingsOrigin != data.SectionName)
            {
                // For data not marked as RST, a different database name rejects the load; the
                // warning names the stored database.
                extension.ReportError(string.Format(REX.DReinfColumn.Resources.Strings.Texts.ErrorBarNormMismatched(), data.SectionName), Autodesk.REX.Common.REXErrorLevel.Warning);
                return false;
            }


            // Data from RST gets its bar set rebuilt from the column's settings and its extra-data
            // flag cleared.
            if (data.SourceProgram == REX.DReinfColumn.eSourceProgram.RST)
            {
                data.TopBarSet.Reset();
                ColumnReinforcement.ColumnReinforcementHelper.BuildReinforcementData(column, ref data.TopBarSet, ThisExtension.Units);
                data.HasExtraData = false;
            }


            ColumnReinforcement.ColumnReinforcementHelper.CopyColumnInfo(column, extension.GetExtensionData());

            // Check if the geometry differs from the host
            if (!extension.IsGeometryDefinition())
            {
                // The column's geometry is read into a separate object so it can be compared with
                // the stored one through the != operator.
                REX.DReinfColumn.DataGeometry hostGeometry = new REX.DReinfColumn.DataGeometry();
                ColumnReinforcement.ColumnReinforcementHelper.FillGeometry(column.Geometry, hostGeometry);

                if (hostGeometry != data.Geometry)
                {
                    // Yes keeps the stored geometry and sets ResetGeometry, so OnRun writes it to
                    // the column. No takes the column's geometry, but only when both use the same
                    // section type.
                    if (MessageBox.Show(extension.GetWindowForParent(), REX.DReinfColumn.Resources.Strings.Texts.MsgRobotGetGeometryFromRxd(), REX.DReinfColumn.Resources.Strings.Texts.RexModuleDescription(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        // Use the stored parameters
                        this.ResetGeometry = true;
                    }
                    else
                    {
                        if (data.Geometry.SectType != (int)ColumnReinforcement.ColumnReinforcementHelper.ToSectionType(column.Geometry.Section))
                        {
                            MessageBox.Show(extension.GetWindowForParent(), REX.DReinfColumn.Resources.Strings.Texts.MsgRobotCouldNotReadRexFile(), REX.DReinfColumn.Resources.Strings.Texts.RexModuleDescription(), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return false;
                        }

                        ColumnReinforcement.ColumnReinforcementHelper.FillGeometry(column.Geometry, data.Geometry);
                    }
                }
                else //Dimensions are the same, fill them
                {
                    ColumnReinforcement.ColumnReinforcementHelper.FillGeometry(column.Geometry, data.Geometry);
                }
            }

            // The result tables and arbitrary layout are refreshed in the same way as in
            // OnSetDialogs.
            data.ResultSet.Rows.Clear();
            data.LoadResultsTables(REX.DReinfColumn.Resources.Strings.Texts.StandardBar(), REX.DReinfColumn.Resources.Strings.Texts.StirrupTie());

            extension.SetHasArbitraryLayout(data.ResultSet.Rows.Count > 0);

            extension.ToggleArbitraryLayout(extension.HasArbitraryLayout());

            data.StateBlock.Validate();
            data.SectionParams.Validate();
            data.BarLayout.Validate();

            // Reached only when every check passed. From here on OnRun re-exports the stored
            // secondary reinforcement.
            DataLoaded = true;
            return true;
        }

        /// <summary>
        /// Returns everything before the last backslash, so "data\\bars\\set.db" gives
        /// "data\\bars". A path with no backslash, or with one only at the start, is returned
        /// unchanged. An empty path gives "", and a null path throws on Length.
        /// </summary>
        private string GetDirectory(string path)
        {
            if (path.Length > 0)
            {
                int index = path.LastIndexOf("\\");
                if (index > 0)
                {
                    path = path.Substring(0, index);
                }
                return path;
            }
            return "";
        }

        private bool RunInRCad(Sections.SectionData sectionData, RobotReinfSettings settings, SectionModels.SectionData reinforcement, ColumnReinforcement.Calculation.ColumnReinforcementExtension extension)
        {
            // Only the RCad context hands off. A true result tells OnRun to stop before storing or
            // exporting anything.
            if (extension.ExtensionContext.Control.RunContext == "RCad")
            {
                extension.System.SystemBase.Tools.Prograss.Show(0);
                extension.System.SystemBase.Tools.Prograss.Header = REX.DReinfColumn.Resources.Strings.Texts.ProgressHeader();
                extension.System.SystemBase.Tools.Prograss.Text = REX.DReinfColumn.Resources.Strings.Texts.ProgressGenerated();
                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;
                // The settings are read fresh from the context, so FormworkOnly below reflects the
                // values RCad provided. OnRun passes in the same object as reinfSettings.
                settings.Read(ref context);
                SortedList parameters = new SortedList();
                sectionData.IsSymmetric = reinfSettings.FormworkOnly;
                // The launcher receives the section description under COLPARAM and the calculation
                // result under REINFORCEMENT.
                parameters.Add("COLPARAM", sectionData);
                parameters.Add("REINFORCEMENT", reinforcement);
                RcadExport.ParameterDialogLauncher launcher = new RcadExport.ParameterDialogLauncher(extension);
                launcher.Run(parameters);
                return true;
            }
            return false;
        }

        /// <summary>
        /// In the RCad context, reads the shared settings from the context and overwrites them with
        /// the bar database, shape database and code names from the extension data. It then writes
        /// them back. Outside RCad it does nothing and returns false.
        /// </summary>
        private bool WriteRCadSettings(ColumnReinforcement.Calculation.ColumnReinforcementExtension extension)
        {
            if (extension.ExtensionContext.Control.RunContext == "RCad")
            {
                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;
                reinfSettings.Read(ref context);
                reinfSettings.BarDbName = extension.GetExtensionData().SectionName;
                reinfSettings.ShapeDbName = extension.GetExtensionData().SourceName;
                reinfSettings.ReinfCode = extension.GetExtensionData().MaterialName;
                reinfSettings.CultureInfoName = "";
                // A reinforcement object is reported only when host data was loaded and either the
                // added bars or the secondary reinforcement has bars.
                reinfSettings.IsReinfObject = HostDataLoaded && (extension.GetExtensionData().AddedBars.HasBars() || extension.GetExtensionData().SecondaryReinf.HasBars());
                reinfSettings.Write(ref context);
                if (!HostDataLoaded)
                {
                    extension.GetExtensionData().AddedBars.SetHasParametricBars(false);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Fills the material fields from the code name. Grade and standard both get it, and
        /// density, Poisson ratio and yield strength are zero. The ultimate strength copies
        /// ShearModulus, which holds the column height from SetSectionGeometry. The method always
        /// returns true.
        /// </summary>
        private bool SetMaterialData(ref Sections.SectionData sectionData, string codeName)
        {
            sectionData.Grade = codeName;
            sectionData.Density = 0d;
            sectionData.PoissonRatio = 0d;
            sectionData.Standard = codeName;
            sectionData.YieldStrength = 0d;
            sectionData.UltimateStrength = sectionData.ShearModulus;
            return true;
        }

    }

#pragma warning restore 1591
}
