namespace BeamDetailing
{
    using DesignModes;
    using BarLists;
    using BeamDesign;
    using BeamReinforcement;
    using DetailModels;
    using PlacementModels;
    using ExportItems;
    using ExportModels;
    using ExtensionCommands;
    using CurvedShapes;
    using RebarHooks;
    using RebarMaterials;
    using BarItems;
    using HookModels;
    using ProgramSources;
    using REX.Common;
    using REX.ContentGenerator.Converters;
    using REX.ContentGenerator.Families;
    using System;
    using System.Collections.Generic;
    using RebarFamilies;

    internal partial class RebarBeamExtension : REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Converts the bars of the given reinforcement object to REX rebar families.
        /// </summary>
        /// <param name="Elev">Reinforcement object with bars</param>
        /// <param name="REXReinfBeamLayout">Steel parameters</param>
        /// <param name="GUID">GUID of the reinforcement</param>
        private Boolean ExportRebarSchedule(
            ReinforcementObject Elev,
            SteelParameters REXReinfBeamLayout,
            string GUID)
        {
            // Both export methods follow the same pattern: one builder per call, many bars created
            // through it, then a single tsk.Finish() at the end. Any early return between
            // creating the builder and that final call would skip it.
            BeamReinforcementExtension rexExtension = (BeamReinforcementExtension)ThisExtension;

            BeamDesignData REXDocumentData = rexExtension.GetBeamData();

            // utility class for reinforcement editing
            RebarFamilyBuilder tsk = new RebarFamilyBuilder(GUID, ((global::SourceAdapters.IOperationGuard)BarLookup).GetDatabaseDirectory());

            // REX family converter
            REXFamilyConverter converter = new REXFamilyConverter();
            converter.Settings.DatabaseAccess = EDBAccess.Full;
            REXRebarBarTypeDescription desc = new REXRebarBarTypeDescription(((ProgramSource)BarLookup).GetRebarDatabase());
            desc.Directory = ((global::SourceAdapters.IOperationGuard)BarLookup).GetDatabaseDirectory();
            REXFamilyType_RebarBarType family = null;
            REXFamilyType_RebarHook hookStart = null;
            REXFamilyType_RebarHook hookEnd = null;

            BarItem barType = null;
            MaterialItem standard = null;
            HookItem barShape = null;

            // Each bar group looks up its family only on its first bar (index 0) and reuses that
            // family and hook pair for every later bar in the group. This assumes all bars of one
            // group share bar size and steel. A bar of a different size later in the same group
            // still gets the first bar's family.
            if (Elev.StirrupPlacements != null)
            {
                // FSUP holds the Identifier value of the previous bar and is passed to the builder
                // with the next one. The first bar gets an empty string. The chain restarts at
                // every group, so bars are only ever linked to a predecessor in the same array.
                string FSUP = "";

                // The loop runs to Elev.StirrupPlacementCount, not to the array length. A count larger than
                // StirrupPlacements throws IndexOutOfRangeException, and a smaller one silently skips the
                // trailing bars.
                for (int i = 0; i < Elev.StirrupPlacementCount; i++)
                {
                    DetailInfo MyBarIn = new DetailInfo(Elev.StirrupPlacements[i]);
                    RebarPlacement DMI = MyBarIn.GetPlacement();

                    if (i == 0)
                    {
                        // barType and barShape are indexed by the bar's own BarRecordIndex, so that
                        // index must be valid for REXReinfBeamLayout.BarRecords. barShape is
                        // assigned in every group but never read afterwards in this method.
                        barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                        standard = REXDocumentData.Concrete.SpanStirrups;
                        barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                        // search for the REX family / type with the given bar properties
                        desc.Steel = standard.GetEntry().GetName();
                        desc.BarSize = barType.GetKey();

                        // GetFamily can return a type other than REXFamilyType_RebarBarType, in
                        // which case the as-cast leaves family null. That null is passed on to the
                        // builder unchecked.
                        REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                        family = tmp as REXFamilyType_RebarBarType;
                        // Fresh, empty hook objects are created per group and filled by the
                        // builder (ApplyStirrupHooks / ApplyBarHooks) before each bar is created. Because they
                        // are shared, the hooks set for one bar are the starting state for the
                        // next bar in the same group.
                        hookStart = new REXFamilyType_RebarHook();
                        hookEnd = new REXFamilyType_RebarHook();
                    }

                    tsk.ApplyStirrupHooks(MyBarIn, hookStart, hookEnd);

                    // Only this group passes a flag, which is true whenever the design mode is
                    // anything other than DesignMode.Default2. The second group uses BuildLink
                    // with no such flag.
                    tsk.BuildStirrup(MyBarIn, family, hookStart, hookEnd, FSUP, (rexExtension.GetBeamData().Concrete.LayoutKind != DesignMode.Default2));
                    // Bars are recorded in the design data only after the builder has processed
                    // them. The recorded object therefore carries the Identifier that
                    // the builder assigned.
                    REXDocumentData.LoadCases.GetRecords().Add(MyBarIn);
                    FSUP = MyBarIn.Identifier;
                }
            }

            if (Elev.LinkPlacements != null)
            {
                string FSUN = "";

                for (int i = 0; i < Elev.LinkPlacementCount; i++)
                {
                    DetailInfo MyBarIn = new DetailInfo(Elev.LinkPlacements[i]);
                    RebarPlacement DMI = MyBarIn.GetPlacement();

                    if (i == 0)
                    {
                        // The second group reads its bar type from REXReinfBeamLayout.BarRecords,
                        // the same array used for the first group, but takes its steel from
                        // EndStirrups instead of SpanStirrups.
                        barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                        standard = REXDocumentData.Concrete.EndStirrups;
                        barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                        // search for the REX family / type with the given bar properties
                        desc.Steel = standard.GetEntry().GetName();
                        desc.BarSize = barType.GetKey();

                        REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                        family = tmp as REXFamilyType_RebarBarType;
                        hookStart = new REXFamilyType_RebarHook();
                        hookEnd = new REXFamilyType_RebarHook();
                    }

                    tsk.ApplyStirrupHooks(MyBarIn, hookStart, hookEnd);

                    tsk.BuildLink(MyBarIn, family, hookStart, hookEnd, FSUN);
                    REXDocumentData.LoadCases.GetExtraRecords().Add(MyBarIn);
                    FSUN = MyBarIn.Identifier;
                }
            }

            if (Elev.BottomLayerBars != null)
            {
                // For jagged groups, the outer count comes from the array itself, but the inner
                // count is one shared field (BottomLayerCount here, TopLayerCount below). Every row must hold
                // at least that many bars.
                for (int vi = Elev.BottomLayerBars.GetLength(0), i = 0; i < vi; i++)
                {
                    // Each row becomes one list, and the ID chain resets per row, so links between
                    // bars never cross rows.
                    List<CurvedRebarShape> barLayer = new List<CurvedRebarShape>();

                    string ID = "";

                    for (int j = 0; j < Elev.BottomLayerCount; j++)
                    {
                        CurvedRebarShape MyBarIn = new CurvedRebarShape(Elev.BottomLayerBars[i][j]);
                        BarHookData DMI = MyBarIn.GetBarData();

                        if (j == 0)
                        {
                            barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                            standard = REXDocumentData.Shear.BottomBarInfo;
                            barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                            // search for the REX family / type with the given bar properties
                            desc.Steel = standard.GetEntry().GetName();
                            desc.BarSize = barType.GetKey();

                            REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                            family = tmp as REXFamilyType_RebarBarType;
                            hookStart = new REXFamilyType_RebarHook();
                            hookEnd = new REXFamilyType_RebarHook();
                        }

                        tsk.ApplyBarHooks(MyBarIn, hookStart, hookEnd);

                        tsk.BuildBar(MyBarIn, family, hookStart, hookEnd, ID);
                        barLayer.Add(MyBarIn);
                        ID = MyBarIn.Identifier;
                    }

                    // Rows are added even when the inner count is zero, which records an empty
                    // list for that row.
                    REXDocumentData.LoadCases.GetGroups().Add(barLayer);
                }
            }

            if (Elev.TopLayerBars != null)
            {
                for (int vi = Elev.TopLayerBars.GetLength(0), i = 0; i < vi; i++)
                {
                    List<CurvedRebarShape> barLayer = new List<CurvedRebarShape>();

                    string ID = "";

                    for (int j = 0; j < Elev.TopLayerCount; j++)
                    {
                        CurvedRebarShape MyBarIn = new CurvedRebarShape(Elev.TopLayerBars[i][j]);
                        BarHookData DMI = MyBarIn.GetBarData();

                        if (j == 0)
                        {
                            barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                            standard = REXDocumentData.Shear.TopBarInfo;
                            barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                            // search for the REX family / type with the given bar properties
                            desc.Steel = standard.GetEntry().GetName();
                            desc.BarSize = barType.GetKey();

                            REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                            family = tmp as REXFamilyType_RebarBarType;
                            hookStart = new REXFamilyType_RebarHook();
                            hookEnd = new REXFamilyType_RebarHook();
                        }

                        tsk.ApplyBarHooks(MyBarIn, hookStart, hookEnd);

                        tsk.BuildBar(MyBarIn, family, hookStart, hookEnd, ID);
                        barLayer.Add(MyBarIn);
                        ID = MyBarIn.Identifier;
                    }

                    REXDocumentData.LoadCases.GetSecondaryGroups().Add(barLayer);
                }
            }

            if (Elev.AdditionalTopBars != null)
            {
                // Row count and per-row bar counts come from Elev.AdditionalTopBarCounts, not from AdditionalTopBars. Both
                // must agree in length, and AdditionalTopBarCounts[i] must not exceed the row's length.
                for (int i = 0; i < Elev.AdditionalTopBarCounts.Length; i++)
                {
                    List<CurvedRebarShape> barLayer = new List<CurvedRebarShape>();

                    string ID = "";

                    for (int j = 0; j < Elev.AdditionalTopBarCounts[i]; j++)
                    {
                        CurvedRebarShape MyBarIn = new CurvedRebarShape(Elev.AdditionalTopBars[i][j]);
                        BarHookData DMI = MyBarIn.GetBarData();

                        if (j == 0)
                        {
                            // The span lookup fills all three out values, but barType and barShape
                            // are overwritten on the next lines. Only standard is kept from it.
                            // The boolean is true here and false for the SpanData rows below.
                            REXDocumentData.AuxSpanData.GetDesignGeometryReinfData(i, true, out barType, out standard, out barShape);

                            barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                            barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                            // search for the REX family / type with the given bar properties
                            desc.Steel = standard.GetEntry().GetName();
                            desc.BarSize = barType.GetKey();

                            REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                            family = tmp as REXFamilyType_RebarBarType;
                            hookStart = new REXFamilyType_RebarHook();
                            hookEnd = new REXFamilyType_RebarHook();
                        }

                        tsk.ApplyBarHooks(MyBarIn, hookStart, hookEnd);

                        tsk.BuildBar(MyBarIn, family, hookStart, hookEnd, ID);
                        barLayer.Add(MyBarIn);
                        ID = MyBarIn.Identifier;
                    }

                    REXDocumentData.LoadCases.GetRows().Add(barLayer);
                }
            }

            if (Elev.AdditionalBottomBars != null)
            {
                for (int i = 0; i < Elev.AdditionalBottomBarCounts.Length; i++)
                {
                    List<CurvedRebarShape> barLayer = new List<CurvedRebarShape>();

                    string ID = "";

                    for (int j = 0; j < Elev.AdditionalBottomBarCounts[i]; j++)
                    {
                        CurvedRebarShape MyBarIn = new CurvedRebarShape(Elev.AdditionalBottomBars[i][j]);
                        BarHookData DMI = MyBarIn.GetBarData();

                        if (j == 0)
                        {
                            REXDocumentData.SpanData.GetDesignGeometryReinfData(i, false, out barType, out standard, out barShape);

                            barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                            barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                            // search for the REX family / type with the given bar properties
                            desc.Steel = standard.GetEntry().GetName();
                            desc.BarSize = barType.GetKey();

                            REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                            family = tmp as REXFamilyType_RebarBarType;
                            hookStart = new REXFamilyType_RebarHook();
                            hookEnd = new REXFamilyType_RebarHook();
                        }

                        tsk.ApplyBarHooks(MyBarIn, hookStart, hookEnd);

                        tsk.BuildBar(MyBarIn, family, hookStart, hookEnd, ID);
                        barLayer.Add(MyBarIn);
                        ID = MyBarIn.Identifier;
                    }

                    REXDocumentData.LoadCases.GetColumns().Add(barLayer);
                }
            }

            if (Elev.EndSectionBars != null)
            {
                string ID = "";

                for (int j = 0; j < Elev.EndSectionBarCount; j++)
                {
                    // This group is a flat array, so its bars form a single ID chain and are
                    // recorded one by one rather than as lists.
                    CurvedRebarShape MyBarIn = new CurvedRebarShape(Elev.EndSectionBars[j]);
                    BarHookData DMI = MyBarIn.GetBarData();

                    if (j == 0)
                    {
                        barType = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].Bar as BarItem;
                        standard = REXDocumentData.Concrete.MiddleStirrups;
                        barShape = REXReinfBeamLayout.BarRecords[DMI.BarRecordIndex].StartHookItem as HookItem;

                        // search for the REX family / type with the given bar properties
                        desc.Steel = standard.GetEntry().GetName();
                        desc.BarSize = barType.GetKey();

                        REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                        family = tmp as REXFamilyType_RebarBarType;
                        hookStart = new REXFamilyType_RebarHook();
                        hookEnd = new REXFamilyType_RebarHook();
                    }

                    tsk.ApplyBarHooks(MyBarIn, hookStart, hookEnd);

                    tsk.BuildBar(MyBarIn, family, hookStart, hookEnd, ID);
                    REXDocumentData.LoadCases.GetSingles().Add(MyBarIn);
                    ID = MyBarIn.Identifier;
                }
            }

            // Contour groups are copied into the design data without passing through the builder.
            // Null rows are skipped entirely, while null entries inside a row are kept as null
            // placeholders, so positions within a row are preserved.
            if (Elev.StirrupZones != null)
            {
                for (int i = 0; i < Elev.StirrupZones.Length; i++)
                {
                    if (Elev.StirrupZones[i] != null)
                    {
                        List<ContourSegments> rebarLayer = new List<ContourSegments>();

                        for (int j = 0; j < Elev.StirrupZones[i].Length; j++)
                        {
                            ContourSegments Rebar = null;

                            if (Elev.StirrupZones[i][j] != null)
                            {
                                Rebar = new ContourSegments(Elev.StirrupZones[i][j]);
                            }

                            rebarLayer.Add(Rebar);
                        }

                        REXDocumentData.LoadCases.GetGrids().Add(rebarLayer);
                    }
                }
            }

            if (Elev.LinkZones != null)
            {
                for (int i = 0; i < Elev.LinkZones.Length; i++)
                {
                    if (Elev.LinkZones[i] != null)
                    {
                        List<ContourSegments> rebarLayer = new List<ContourSegments>();

                        for (int j = 0; j < Elev.LinkZones[i].Length; j++)
                        {
                            ContourSegments Rebar = null;

                            if (Elev.LinkZones[i][j] != null)
                            {
                                Rebar = new ContourSegments(Elev.LinkZones[i][j]);
                            }

                            rebarLayer.Add(Rebar);
                        }

                        REXDocumentData.LoadCases.GetExtraGrids().Add(rebarLayer);
                    }
                }
            }

            // This final builder call runs once after all groups, including when every group array
            // is null. The method returns true whatever the family lookups produced.
            tsk.Finish();
            return true;
        }

        /// <summary>
        /// Converts the anchorage bars to REX rebar families.
        /// </summary>
        /// <param name="REXReinfBeamLayout">Steel parameters</param>
        private Boolean ExportRebarFamilies(SteelParameters REXReinfBeamLayout)
        {
            // This overload uses the GUID supplied by BarLookup.wi().
            return ExportRebarFamiliesTo(REXReinfBeamLayout, BarLookup.GetTemplateName());
        }
        
        /// <summary>
        /// Converts the anchorage bars to REX rebar families.
        /// </summary>
        /// <param name="REXReinfBeamLayout">Steel parameters</param>
        /// <param name="GUID">GUID of the reinforcement</param>
        private Boolean ExportRebarFamiliesTo(
            SteelParameters REXReinfBeamLayout,
            string GUID)
        {
            BeamReinforcementExtension rexExtension = (BeamReinforcementExtension)ThisExtension;

            BeamDesignData REXDocumentData = rexExtension.GetBeamData();

            // utility class for reinforcement editing
            RebarFamilyBuilder tsk = new RebarFamilyBuilder(GUID, ((global::SourceAdapters.IOperationGuard)BarLookup).GetDatabaseDirectory());

            // REX family converter
            REXFamilyConverter converter = new REXFamilyConverter();
            converter.Settings.DatabaseAccess = EDBAccess.Full;
            REXRebarBarTypeDescription desc = new REXRebarBarTypeDescription(((ProgramSource)BarLookup).GetRebarDatabase());
            desc.Directory = ((global::SourceAdapters.IOperationGuard)BarLookup).GetDatabaseDirectory();
            REXFamilyType_RebarBarType family = null;
            REXFamilyType_RebarHook hookStart = null;
            REXFamilyType_RebarHook hookEnd = null;

            // revit types
            Autodesk.Revit.DB.Structure.RebarBarType barType = null;
            Autodesk.Revit.DB.Structure.RebarHookType barShapeStart = null;
            Autodesk.Revit.DB.Structure.RebarHookType barShapeEnd = null;

            BarItem barType1 = null;
            MaterialItem standard = null;
            // Bars here already live in the design data's anchorage lists and are read from there,
            // not from a ReinforcementObject. Nothing is added back to those lists.
            BeamDesignData.AnchorageData sstirrup = REXDocumentData.Anchorage;
            if (sstirrup != null)
            {
                // Unlike the first method, the family is resolved for every bar, not once per
                // group, because each bar can map to a different preset type.
                if ((sstirrup.GetLoads() != null) && (sstirrup.GetLoads().Count > 0))
                {
                    for (int i = 0; i < sstirrup.GetLoads().Count; i++)
                    {
                        CurvedRebarShape barIn = sstirrup.GetLoads()[i];
                        BarHookData MyBarIn = barIn.GetBarData();

                        // get portfolio type
                        barType1 = null;
                        // Preset (portfolio) types are tried only when the design data is locked.
                        // When GetRebarShapeByDir finds nothing, barType1 stays null and the model types
                        // are used below.
                        if (REXDocumentData.GetLocked())
                        {
                            barType1 = GetRebarShapeByDir(
                                ResolveBarSize(MyBarIn.ShapeDiameter, MyBarIn.SteelGrade),
                                MyBarIn.SteelGrade,
                                out standard);

                            // search for the REX family / type with the given bar properties
                            if (barType1 != null)
                            {
                                // standard is an out value of GetRebarShapeByDir and is read only when
                                // barType1 is non-null.
                                desc.Steel = standard.GetEntry().GetName();
                                desc.BarSize = barType1.GetKey();

                                REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                                family = tmp as REXFamilyType_RebarBarType;
                                hookStart = new REXFamilyType_RebarHook();
                                hookEnd = new REXFamilyType_RebarHook();
                            }
                        }

                        // get original type
                        if (barType1 == null)
                        {
                            barType = REXReinfBeamLayout.BarRecords[MyBarIn.BarRecordIndex].revitRebarBarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            barShapeStart = REXReinfBeamLayout.BarRecords[MyBarIn.BarRecordIndex].revitRebarHookType_StartPoint as Autodesk.Revit.DB.Structure.RebarHookType;
                            barShapeEnd = REXReinfBeamLayout.BarRecords[MyBarIn.BarRecordIndex].revitRebarHookType_EndPoint as Autodesk.Revit.DB.Structure.RebarHookType;
                            
                            // get REX families
                            BarLookup.GetFamilyTypes(
                                barType,
                                barShapeStart,
                                barShapeEnd,
                                out family,
                                out hookStart,
                                out hookEnd);
                        }

                        // When the locked path is taken, the hooks are new objects for this bar.
                        // When the fallback is taken, they are whatever aer returned. In both
                        // cases the builder sets them before creating the bar.
                        tsk.ApplyBarHooks(barIn, hookStart, hookEnd);

                        tsk.BuildBar(barIn, family, hookStart, hookEnd);
                    }
                }

                if ((sstirrup.GetNodes() != null) && (sstirrup.GetNodes().Count > 0))
                {
                    for (int i = 0; i < sstirrup.GetNodes().Count; i++)
                    {
                        DetailInfo barIn = sstirrup.GetNodes()[i];
                        RebarPlacement MyBarIn = barIn.GetPlacement();

                        // get portfolio type
                        barType1 = null;
                        if (REXDocumentData.GetLocked())
                        {
                            barType1 = GetRebarShapeByDir(
                                ResolveBarSize(MyBarIn.ShapeDiameter, MyBarIn.SteelGrade),
                                MyBarIn.SteelGrade,
                                out standard);

                            // search for the REX family / type with the given bar properties
                            if (barType1 != null)
                            {
                                desc.Steel = standard.GetEntry().GetName();
                                desc.BarSize = barType1.GetKey();

                                REXFamilyType tmp = converter.GetFamily(desc, EElementType.Single, EMaterial.Reinforcement, ECategoryType.Reinforcement);
                                family = tmp as REXFamilyType_RebarBarType;
                                hookStart = new REXFamilyType_RebarHook();
                                hookEnd = new REXFamilyType_RebarHook();
                            }
                        }

                        // get original type
                        if (barType1 == null)
                        {
                            // Placement bars use RebarPlacement.BarRecordIndex as their index into BarRecords, while
                            // the curved shapes above use BarHookData.BarRecordIndex.
                            barType = REXReinfBeamLayout.BarRecords[MyBarIn.BarRecordIndex].revitRebarBarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            barShapeStart = REXReinfBeamLayout.BarRecords[MyBarIn.BarRecordIndex].revitRebarHookType_StartPoint as Autodesk.Revit.DB.Structure.RebarHookType;
                            barShapeEnd = REXReinfBeamLayout.BarRecords[MyBarIn.BarRecordIndex].revitRebarHookType_EndPoint as Autodesk.Revit.DB.Structure.RebarHookType;

                            // get REX families
                            BarLookup.GetFamilyTypes(
                                barType, 
                                barShapeStart, 
                                barShapeEnd,
                                out family, 
                                out hookStart, 
                                out hookEnd);
                        }

                        // Placement bars go through ApplyStirrupHooks and BuildStirrup, the same hook step
                        // used for the first two groups of ExportRebarSchedule. Curved shapes use
                        // ApplyBarHooks and BuildBar instead.
                        tsk.ApplyStirrupHooks(barIn, hookStart, hookEnd);

                        tsk.BuildStirrup(barIn, family, hookStart, hookEnd);
                    }
                }
            }

            // This final call runs even when the anchorage data is null and no bar was created.
            tsk.Finish();

            return true;
        }
    }
}
