/*
 * Turns the calculated column reinforcement into rebar through BarCatalog, and first fills the
 * extension data's top bar set with bar sections, hooks and cover distances. Those come either
 * from the Revit types (PopulateReinforcementData) or from the catalog's stored lists
 * (RestoreReinforcementData). ReinforceBars runs several phases in turn: added main bars, extra
 * group bars and stirrups, then the optional secondary bars and stirrups. In each phase every bar
 * gets either a catalog bar set, bend and hooks (extended mode) or Revit bar and hook types from
 * the layout segments. Its path is then checked, or it is added and its profile points are checked
 * against the returned rebar index. One shared success flag collects failures and is reported once
 * per phase; TryRunInRCad instead hands the data to a dialog when running in RCad, and
 * ProcessMountingParts places mounting parts in the model view.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Collections.ObjectModel;
using System.Windows.Forms;

using Autodesk.Revit.DB.Structure;
using Rcad.Common;
using Autodesk.REX.Common;
using REX.Common.Robot;
using REX.Common.Revit.Concrete;
using REX.Common.Geometry;
using App.ItemKinds;
using App.Roles;
using Primitives;
using ColumnReinforcement.Calculation;

namespace RebarExport 
{
	/// <summary>
	/// The extension to generate reinforcement for columns.
	/// </summary>
	internal partial class ColumnRebarExtension : REX.Common.REXExtensionObject, App.Dialogs.IDialogHandler
	{
        /// <summary>
        /// Fills the bar, hook and cover lists from the types of the Revit document.
        /// </summary>
        protected void PopulateReinforcementData()
        {
            // The cast throws InvalidCastException if ThisExtension is not a
            // ColumnReinforcementExtension; everything this method builds is written into that
            // extension's data object.
            ColumnReinforcementExtension REXExtension = (ColumnReinforcementExtension)ThisExtension;

            ReadOnlyCollection<RebarBarType> barTypes = this.BarCatalog.BarTypes;
            ReadOnlyCollection<RebarHookType> hookTypes = this.BarCatalog.StandardHookTypes;
            ReadOnlyCollection<RebarCoverType> coverTypes = ColumnModel.GetCoverTypes();

            // The three top lists are emptied before refilling, so calling this method again does
            // not duplicate sections, hooks or covers.
            REXExtension.GetExtensionData().TopBarSet.ClearSections();
            REXExtension.GetExtensionData().TopBarSet.ClearPoints();
            REXExtension.GetExtensionData().TopBarSet.ClearAreas();

            for (int i = 0; i < barTypes.Count; i++)
            {
                Materials.MaterialRecord material = this.BarCatalog.GetSteelMaterial(barTypes[i]);

                // A missing material, or one whose name is empty, is replaced by a new record
                // named with the localized null-material text, so every bar set carries a named
                // material.
                if (material == null || material.GetName() == "")
                {
                    material = new Materials.MaterialRecord();
                    material.SetName(REX.DReinfColumn.Resources.Strings.Texts.FormTypeMaterialNull());
                }

                // The catalog's bend diameter for this bar type is passed for all three bend
                // arguments of the RebarBend.
                GroupedUnitModel.RebarBend bend = new GroupedUnitModel.RebarBend(this.BarCatalog.GetBendDiameter(barTypes[i]), this.BarCatalog.GetBendDiameter(barTypes[i]), this.BarCatalog.GetBendDiameter(barTypes[i]), material);
                // Each Revit bar type becomes one section named after the type, with its diameter
                // and the bend built above; sections keep the order of barTypes.
                RebarModel.BarSet barSet = new RebarModel.BarSet(barTypes[i].Name, this.BarCatalog.GetBarDiameter(barTypes[i]), bend);

                REXExtension.GetExtensionData().TopBarSet.AddSection(barSet);
            }

            // A placeholder hook with the empty-combo text and zero angle and multiplier is added
            // first. The hook list therefore has hookTypes.Count + 1 entries, and point i (i >= 1)
            // corresponds to hookTypes[i - 1]; with 3 hook types the points are 0 to 3.
            PlainUnitModel.RebarHook hook = new PlainUnitModel.RebarHook(REX.DReinfColumn.Resources.Strings.Texts.ComboNull(), 0, 0);
            REXExtension.GetExtensionData().TopBarSet.AddPoint(hook);

            for (int i = 1; i <= hookTypes.Count; i++)
            {
                hook = new PlainUnitModel.RebarHook(hookTypes[i - 1].Name, this.BarCatalog.GetHookAngle(hookTypes[i - 1]), this.BarCatalog.GetHookMultiplier(hookTypes[i - 1]));
                REXExtension.GetExtensionData().TopBarSet.AddPoint(hook);
            }

            // Label of the cover used by the first entry element; each cover's value is compared
            // with it below to choose the default cover.
            string defaultCoverName = ColumnModel.GetFullLabel(ColumnModel.GetFirstEntryElement());


            for (int i = 0; i < coverTypes.Count; i++)
            {
                // The Revit cover distance goes through BaseSectionChar with the current context
                // before it is stored in the cover entry.
                CoverModel.CoverDistance cover = new CoverModel.CoverDistance(coverTypes[i].Name, Helpers.RebarMaterialHelper.BaseSectionChar(ThisContext, coverTypes[i].CoverDistance));
                REXExtension.GetExtensionData().TopBarSet.AddArea(cover);

                // A cover whose value matches the default label becomes the layout cover, sets the
                // unit factor from its distance and resets defaults. This happens only outside API
                // context, so API runs keep their existing cover and defaults. If several covers
                // match, each match overwrites the previous one and the last wins.
                if (cover.GetValue() == defaultCoverName && !ThisExtension.ExtensionContext.Control.APIContext)
                {
                    REXExtension.GetExtensionData().BarLayout.Cover = cover;
                    REXExtension.GetExtensionData().SetUnitFactor(cover.Distance);
                    REXExtension.GetExtensionData().SetDefaults();
                }
            }

            // The bottom bar set is only emptied here; nothing is added back to it.
            REXExtension.GetExtensionData().BottomBarSet.ClearSections();
            REXExtension.GetExtensionData().BottomBarSet.ClearPoints();
            REXExtension.GetExtensionData().BottomBarSet.ClearAreas();
        }

        /// <summary>
        /// Fills the bar, hook and cover lists from the bar sizes and hooks already known to the calculator.
        /// </summary>
        protected void RestoreReinforcementData()
        {
            // Same cast as in PopulateReinforcementData; an extension of another type throws here.
            ColumnReinforcementExtension REXExtension = (ColumnReinforcementExtension)ThisExtension;

            // The catalog's already built bar sets and hooks are used as they are, so no material,
            // bend or diameter lookup is done here, unlike in PopulateReinforcementData.
            ReadOnlyCollection<RebarModel.BarSet> barSets = this.BarCatalog.BarSizes;
            ReadOnlyCollection<PlainUnitModel.RebarHook> hooks = this.BarCatalog.HookAngles;
            ReadOnlyCollection<Autodesk.Revit.DB.Structure.RebarCoverType> coverTypes = ColumnModel.GetCoverTypes();

            REXExtension.GetExtensionData().TopBarSet.ClearSections();
            REXExtension.GetExtensionData().TopBarSet.ClearPoints();
            REXExtension.GetExtensionData().TopBarSet.ClearAreas();

            for (int i = 0; i < barSets.Count; i++)
            {
                REXExtension.GetExtensionData().TopBarSet.AddSection(barSets[i]);
            }

            PlainUnitModel.RebarHook hook = new PlainUnitModel.RebarHook(REX.DReinfColumn.Resources.Strings.Texts.ComboNull(), 0, 0);
            REXExtension.GetExtensionData().TopBarSet.AddPoint(hook);

            // The loop begins at index 1, so hooks[0] is not copied; point 0 of the list is the
            // placeholder added just above.
            for (int i = 1; i < hooks.Count; i++)
            {
                REXExtension.GetExtensionData().TopBarSet.AddPoint(hooks[i]);
            }

            string defaultCoverName = ColumnModel.GetFullLabel(ColumnModel.GetFirstEntryElement());

            for (int i = 0; i < coverTypes.Count; i++)
            {
                CoverModel.CoverDistance cover = new CoverModel.CoverDistance(coverTypes[i].Name, Helpers.RebarMaterialHelper.BaseSectionChar(ThisContext, coverTypes[i].CoverDistance));
                REXExtension.GetExtensionData().TopBarSet.AddArea(cover);

                // There is no API-context test here, so a matching cover resets the layout cover,
                // unit factor and defaults in every run context.
                if (cover.GetValue() == defaultCoverName)
                {
                    REXExtension.GetExtensionData().BarLayout.Cover = cover;
                    REXExtension.GetExtensionData().SetUnitFactor(cover.Distance);
                    REXExtension.GetExtensionData().SetDefaults();
                }
            }
        }

        #region Calculation

        /// <summary>
        /// Calculation module
        /// </summary>
        /// <param name="reinforcement">sectional reinforcement of column</param>
        /// <param name="sectionParams">geometric parameters of column</param>
        /// <param name="layout">additional parameters of bars</param>
        /// <param name="bars">bars of the column</param>
        /// <param name="extension">Extension</param>
        /// <param name="generateSecondary">If true the secondary reinforcement is generated too</param>
        private void ReinforceBars(SectionModels.SectionData reinforcement, Sections.SectionData sectionParams, RebarData.BarLayout layout, Rcad.Common.RCAD_DB_Bar[] bars, ColumnReinforcementExtension extension, bool generateSecondary )
        {                        
            // Post-generate correction is switched on only when managed rebars exist and the list
            // is not empty, and off otherwise; it is set before any rebar is added or checked.
            BarCatalog.GetFamilyConverter().Settings.RebarPostGenerateCorrection = false;

            if (ManagedRebars != null && ManagedRebars.Count>0 )
            {
                BarCatalog.GetFamilyConverter().Settings.RebarPostGenerateCorrection = true;
            }

            // These variables are shared by all loops below and keep their last values between
            // bars; rebarIndex receives the index returned by the add calls in the secondary
            // phases.
            int rebarIndex = 0;
            RebarBarType barType = null;
            RebarHookType startHookType = null,
                          endHookType = null;

            RebarModel.BarSet barSet = null;
            GroupedUnitModel.RebarBend bend = null;
            PlainUnitModel.RebarHook startHook = null;
            PlainUnitModel.RebarHook endHook = null;

            try
            {
                // ProcessedCount is the total from CountBars. The progress step count is that
                // total times the entry count; for example 12 bars and 3 entries give 36 steps.
                this.ProcessedCount = CountBars(reinforcement);

                if (this.ShowProgress)
                {
                    this.BarCatalog.ShowProgress = true;

                    int steps = this.ProcessedCount * this.ColumnModel.GetEntryCount();


                    extension.System.SystemBase.Tools.Prograss.Show(steps);
                    extension.System.SystemBase.Tools.Prograss.Header = REX.DReinfColumn.Resources.Strings.Texts.ProgressHeader();
                    extension.System.SystemBase.Tools.Prograss.Text = REX.DReinfColumn.Resources.Strings.Texts.ProgressGenerated();
                    extension.System.SystemBase.Tools.Prograss.Steps = steps;
                }

                // Starts out false when the reinforcement has no parts; this value is the final
                // outcome if added bars are disabled and no secondary reinforcement is generated.
                bool success = reinforcement.PartCount == 0 ? false : true;

                ReinforcedColumn.ColumnReinforcementData.AddedReinforcement addedBars = extension.GetExtensionData().AddedBars;

                ReinforcedColumn.ColumnReinforcementData.ReinforcementSet secondary ;
                secondary = extension.GetExtensionData().SecondaryReinf;

                // Defaults only; GetBarEnds or GetHookEnds overwrites both kinds for every bar
                // before it is used.
                ItemKind startKind = ItemKind.Up;
                ItemKind endKind = ItemKind.Down;

                
                // The main-bar, group-bar and stirrup phases all run only when the added
                // reinforcement is enabled.
                if (addedBars.IsEnabled())
                {
                    // An empty main-bar list counts as a failure for this phase.
                    success = addedBars.Bars().Count == 0 ? false : true;

                    
                    for (int i = 0; i < addedBars.Bars().Count; i++)
                    {

                        RebarBars.RebarBar bar = addedBars.Bars()[i];
                        RebarGeometry.PointPattern pattern = bar.GetShapeData();

                        // In extended mode the bar set and bend are found through a shape name
                        // derived from the pattern's radius and label. If none is found the bar is
                        // skipped with continue, and success is left unchanged.
                        if (extension.GetExtensionData().IsExtended())
                        {
                            barSet = FindShapeByName(FindShapeNameByLength(pattern.Radius, pattern.Label), pattern.Label, out bend);
                            if (barSet == null) continue;

                            startHook = FindHookByAngle(pattern.StartIndex);
                            endHook = FindHookByAngle(pattern.EndIndex);
                        }
                        else
                        {
                            // Outside extended mode the layout segment chosen by pattern.Variant
                            // supplies the Revit bar type (DefaultValue), start hook
                            // (CurrentValue) and end hook (LimitValue). The 'as' casts give null
                            // when a value has another type.
                            barType = layout.Segments[pattern.Variant].DefaultValue as RebarBarType;
                            startHookType = layout.Segments[pattern.Variant].CurrentValue as RebarHookType;
                            endHookType = layout.Segments[pattern.Variant].LimitValue as RebarHookType;
                            // The path points are adjusted for the bar type by reference before
                            // the end kinds are read and the path is checked.
                            this.AdjustBarPoints(ref pattern.Points, barType);
                        }

                        this.GetBarEnds(pattern, out startKind, out endKind);


                        if (extension.GetExtensionData().IsExtended())
                        {
                            // Path offset is 0; a failed check only clears success, and the loop
                            // goes on so that every bar is still tried.
                            if (BarCatalog.CheckBarPathWithLayout(pattern.Points, pattern.AxisVector, 0, barSet, startHook, endHook
                                                , startKind, endKind, bend, bar.Label) == false)
                                success = false;
                        }
                        else
                        {
                            if (BarCatalog.CheckBarPath(pattern.Points, pattern.AxisVector, 0, barType, startHookType, endHookType
                                                , startKind, endKind) == false)
                                success = false;
                        }
                      
                    }
                    // The main-bar error is reported at this point because success is reassigned
                    // on the next line; the group-bar loop reports its own outcome after it.
                    if (!success)
                        extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorBarsGener(), REXErrorLevel.Not_OK);

                    // The group-bar phase starts out failed only when there are no extra bars and
                    // the section shape is NoType. With any other shape, an empty extra-bar list
                    // counts as success.
                    success = addedBars.ExtraBars().Count == 0 && sectionParams.Shape == RoleKind.NoType ? false : true;

                    for (int i = 0; i < addedBars.ExtraBars().Count; i++)
                    {

                        RebarBars.RebarBar groupBar = addedBars.ExtraBars()[i];
                        RebarGeometry.PointPattern pattern = groupBar.GetShapeData();

                        if (extension.GetExtensionData().IsExtended())
                        {
                            // Same lookup as for main bars: a group bar without a matching shape
                            // is skipped without affecting success.
                            barSet = FindShapeByName(FindShapeNameByLength(pattern.Radius, pattern.Label), pattern.Label, out bend);
                            if (barSet == null) continue;

                            startHook = FindHookByAngle(pattern.StartIndex);
                            endHook = FindHookByAngle(pattern.EndIndex);
                        }
                        else
                        {
                            // Group bars also take their bar and hook types from the layout
                            // segment chosen by pattern.Variant.
                            barType = layout.Segments[pattern.Variant].DefaultValue as RebarBarType;
                            startHookType = layout.Segments[pattern.Variant].CurrentValue as RebarHookType;
                            endHookType = layout.Segments[pattern.Variant].LimitValue as RebarHookType;
                            this.AdjustBarPoints(ref pattern.Points, barType);
                        }

                        this.GetBarEnds(pattern, out startKind, out endKind);


                        if (extension.GetExtensionData().IsExtended())
                        {
                            if (BarCatalog.CheckBarPathWithLayout(pattern.Points, pattern.AxisVector, 0, barSet, startHook, endHook
                                                , startKind, endKind, bend, groupBar.Label) == false)
                                success = false;
                        }
                        else
                        {
                            if (BarCatalog.CheckBarPath(pattern.Points, pattern.AxisVector, 0, barType, startHookType, endHookType
                                                , startKind, endKind) == false)
                                success = false;
                        }

                    }
                    if (!success)
                        extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorBarsGener(), REXErrorLevel.Not_OK);

                    // The group-bar outcome is reported above; the stirrup phase starts out failed
                    // only when it has no stirrups.
                    success = addedBars.Stirrups().Count == 0 ? false : true;

                    // Each stirrup is added as rebar, not only checked, and its index is then used
                    // for the zone checks.
                    for (int i = 0; i < addedBars.Stirrups().Count; i++)
                    {
                        Stirrups.StirrupShape stirrup = addedBars.Stirrups()[i];

                        GeometryModel.GeometryState geometry = stirrup.GetGeometryState();

                        if (extension.GetExtensionData().IsExtended())
                        {
                            // For stirrups the shape name is looked up from geometry.OriginX and
                            // the geometry label, rather than from a pattern radius.
                            barSet = FindShapeByName(FindShapeNameByLength(geometry.OriginX, geometry.Label), geometry.Label, out bend);
                            if (barSet == null) continue;

                            startHook = FindHookByAngle(geometry.StartIndex);
                            endHook = FindHookByAngle(geometry.EndIndex);
                        }
                        else
                        {
                            // Stirrups choose their layout segment by geometry.Kind instead of a
                            // pattern variant.
                            barType = layout.Segments[geometry.Kind].DefaultValue as RebarBarType;
                            startHookType = layout.Segments[geometry.Kind].CurrentValue as RebarHookType;
                            endHookType = layout.Segments[geometry.Kind].LimitValue as RebarHookType;

                            // The primary curve is adjusted for the bar type for every section
                            // type except RectangularCylinder.
                            if(sectionParams.SectionType != REXSectionType.RectangularCylinder )
                            this.AdjustBarPoints(ref geometry.PrimaryCurve, barType);
                        }

                        // Main stirrups are added with the fixed Z direction {0, 0, 1}; secondary
                        // stirrups pass geometry.ControlPolygon instead.
                        double[] direction ={ 0, 0, 1 };

                        int stirrupIndex;

                        // For either section type, the stirrup goes through AddStandardRebar in
                        // extended mode or AddArrayPathsWithTail otherwise. stirrupIndex is the
                        // returned index of the added rebar, which the group checks below refer
                        // to.
                        if (sectionParams.SectionType == REXSectionType.RectangularCylinder)
                        {
                            this.GetHookEnds(geometry, out startKind, out endKind);

                            if (extension.GetExtensionData().IsExtended())
                                stirrupIndex = BarCatalog.AddStandardRebar(geometry.PrimaryCurve, geometry.StartPoint, barSet, startHook, endHook
                                                                    , startKind, endKind, bend, direction, stirrup.Mark);
                            else
                                stirrupIndex = BarCatalog.AddArrayPathsWithTail(geometry.PrimaryCurve, geometry.StartPoint, barType, startHookType, endHookType
                                                                    , startKind, endKind, direction);

                        }
                        else
                        {
                            this.GetHookEnds(geometry, out startKind, out endKind);

                            if (extension.GetExtensionData().IsExtended())
                                stirrupIndex = BarCatalog.AddStandardRebar(geometry.PrimaryCurve, geometry.StartPoint, barSet, startHook, endHook
                                                                    , startKind, endKind, bend, direction, stirrup.Mark);
                            else
                                stirrupIndex = BarCatalog.AddArrayPathsWithTail(geometry.PrimaryCurve, geometry.StartPoint, barType, startHookType, endHookType
                                                                    , startKind, endKind, direction);
                        }

                        // The stirrup's profile points are taken from the entry with the same
                        // index in the zone list, so that list must be at least as long as the
                        // stirrup list.
                        ProfilePoint[] points = addedBars.Zones()[i].GetZones();

                        // Each profile point's X, Z and Kind is checked against the stirrup's
                        // rebar group; extended mode uses the Variant check. One failed point
                        // clears success, but the remaining points are still checked.
                        for (int j = 0; j < points.Length; j++)
                        {

                            if (extension.GetExtensionData().IsExtended())
                            {
                                if (BarCatalog.CheckPathGroupVariant(stirrupIndex, points[j].X, points[j].Z
                                                                   , points[j].Kind) == false)
                                    success = false;
                            }
                            else
                            {
                                if (BarCatalog.CheckPathGroup(stirrupIndex, points[j].X, points[j].Z
                                                                   , points[j].Kind) == false)
                                    success = false;
                            }
                        }


                    }
                    // Reports the stirrup phase's failure; this phase fails on an empty stirrup
                    // list, a failed zone check, or an exception caught below.
                    if (!success)
                        extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorStirrupGener(), REXErrorLevel.Not_OK);


                }

                // Secondary reinforcement is handled whenever generateSecondary is true, whether
                // or not added bars are enabled. Success is reset to true, so empty secondary
                // lists count as success.
                if (generateSecondary )
                {
                    success = true;
                    for (int i = 0; i < secondary.Bars().Count; i++)
                    {
                        RebarBars.RebarBar secondaryBar = secondary.Bars()[i];
                        RebarGeometry.PointPattern pattern = secondaryBar.GetShapeData();


                        if (extension.GetExtensionData().IsExtended())
                        {
                            // A secondary bar without a matching catalog shape is skipped, and no
                            // rebar index is produced for it.
                            barSet = FindShapeByName(FindShapeNameByLength(pattern.Radius, pattern.Label), pattern.Label, out bend);
                            if (barSet == null) continue;

                            startHook = FindHookByAngle(pattern.StartIndex);
                            endHook = FindHookByAngle(pattern.EndIndex);

                        }
                        else
                        {
                            // Secondary bars take their bar and hook types from the layout segment
                            // chosen by pattern.Variant, just as main bars do.
                            barType = layout.Segments[pattern.Variant].DefaultValue as RebarBarType;
                            startHookType = layout.Segments[pattern.Variant].CurrentValue as RebarHookType;
                            endHookType = layout.Segments[pattern.Variant].LimitValue as RebarHookType;

                            this.AdjustBarPoints(ref pattern.Points, barType);
                        }
                        this.GetBarEnds(pattern, out startKind, out endKind);

                        // A bar whose zone entry at the same index exists, is not null and has
                        // zones is added as rebar, and its zone points are checked. Otherwise only
                        // its path is checked and nothing is added here. The Count test keeps a
                        // shorter zone list from being indexed past its end.
                        if (secondary.BarZones().Count > i && secondary.BarZones()[i] != null && secondary.BarZones()[i].GetZoneCount() > 0)
                        {

                            ProfilePoint[] points = secondary.BarZones()[i].GetZones();

                            // Secondary bars are added along their axis with the pattern's normal
                            // vector; the returned index identifies the new rebar in the simple
                            // path-group checks.
                            if (extension.GetExtensionData().IsExtended())
                                rebarIndex = BarCatalog.AddContinuousRebar(pattern.Points, pattern.AxisVector, barSet, startHook, endHook
                                                                                , startKind, endKind, bend, pattern.NormalVector, secondaryBar.Label);
                            else
                                rebarIndex = BarCatalog.AddSimpleArrayPathsWithTail(pattern.Points, pattern.AxisVector, barType, startHookType, endHookType
                                                                                , startKind, endKind, pattern.NormalVector);

                            for (int j = 0; j < points.Length; j++)
                            {
                                if (extension.GetExtensionData().IsExtended())
                                {
                                    // Each zone point's X, Z and Kind is checked against the
                                    // just-added bar; a failure clears success and the remaining
                                    // points are still checked.
                                    if (BarCatalog.CheckSimplePathGroupVariant(rebarIndex, points[j].X, points[j].Z, points[j].Kind) == false)
                                        success = false;
                                }
                                else
                                {
                                    if (BarCatalog.CheckSimplePathGroup(rebarIndex, points[j].X, points[j].Z, points[j].Kind) == false)
                                        success = false;
                                }

                            }
                            

                        }
                        else
                        {
                            if (extension.GetExtensionData().IsExtended())
                            {
                                if (BarCatalog.CheckBarPathWithLayout(pattern.Points, pattern.AxisVector, 0, barSet, startHook, endHook
                                                    , startKind, endKind, bend, secondaryBar.Label) == false)
                                    success = false;
                            }
                            else
                            {
                                if (BarCatalog.CheckBarPath(pattern.Points, pattern.AxisVector, 0, barType, startHookType, endHookType
                                                    , startKind, endKind) == false)
                                    success = false;
                            }

                        }


                    }

                    // Reports the secondary-bar outcome before success is reset for the secondary
                    // stirrups.
                    if (!success)
                        extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorBarsGener(), REXErrorLevel.Not_OK);

                    // The secondary-bar result is reported above; the secondary stirrups start
                    // again from success.
                    success = true;
                    for (int i = 0; i < secondary.Stirrups().Count; i++)
                    {
                        Stirrups.StirrupShape secondaryStirrup = secondary.Stirrups()[i];

                        GeometryModel.GeometryState geometry = secondaryStirrup.GetGeometryState();

                        // A secondary stirrup without a matching catalog shape is skipped and is
                        // neither added nor checked.
                        if (extension.GetExtensionData().IsExtended())
                        {
                            barSet = FindShapeByName(FindShapeNameByLength(geometry.OriginX, geometry.Label), geometry.Label, out bend);
                            if (barSet == null) continue;

                            startHook = FindHookByAngle(geometry.StartIndex);
                            endHook = FindHookByAngle(geometry.EndIndex);
                        }
                        else
                        {
                            // Secondary stirrups choose their layout segment by geometry.Kind; as
                            // for main stirrups, the curve is not adjusted for RectangularCylinder
                            // sections.
                            barType = layout.Segments[geometry.Kind].DefaultValue as RebarBarType;
                            startHookType = layout.Segments[geometry.Kind].CurrentValue as RebarHookType;
                            endHookType = layout.Segments[geometry.Kind].LimitValue as RebarHookType;
                            if(sectionParams.SectionType != REXSectionType.RectangularCylinder)
                            this.AdjustBarPoints(ref geometry.PrimaryCurve, barType);
                        }
                        // Here the hook end kinds are read once, before the section-type branch,
                        // and the same kinds serve both branches.
                        this.GetHookEnds(geometry, out startKind, out endKind);
                        if (sectionParams.SectionType == REXSectionType.RectangularCylinder)
                        {
                            if (extension.GetExtensionData().IsExtended())
                                rebarIndex = BarCatalog.AddStandardRebar(geometry.PrimaryCurve, geometry.StartPoint, barSet, startHook, endHook
                                                                   , startKind, endKind, bend, geometry.ControlPolygon, secondaryStirrup.Mark);
                            else
                                rebarIndex = BarCatalog.AddArrayPathsWithTail(geometry.PrimaryCurve, geometry.StartPoint, barType, startHookType, endHookType
                                                                   , startKind, endKind, geometry.ControlPolygon);

                        }
                        else
                        {
                            if (extension.GetExtensionData().IsExtended())
                                rebarIndex = BarCatalog.AddStandardRebar(geometry.PrimaryCurve, geometry.StartPoint, barSet, startHook, endHook
                                                                   , startKind, endKind, bend, geometry.ControlPolygon, secondaryStirrup.Mark);
                            else
                                rebarIndex = BarCatalog.AddArrayPathsWithTail(geometry.PrimaryCurve, geometry.StartPoint, barType, startHookType, endHookType
                                                                   , startKind, endKind, geometry.ControlPolygon);
                        }
                        // Every secondary stirrup that reaches this point is added, but its zone
                        // points are checked only when a matching, non-null, non-empty zone entry
                        // exists at the same index.
                        if (secondary.Zones().Count > i && secondary.Zones()[i] != null && secondary.Zones()[i].GetZoneCount() > 0)
                        {

                            ProfilePoint[] points = secondary.Zones()[i].GetZones();


                            for (int j = 0; j < points.Length; j++)
                            {
                                if (extension.GetExtensionData().IsExtended())
                                {
                                    if (BarCatalog.CheckPathGroupVariant(rebarIndex, points[j].X, points[j].Z, points[j].Kind) == false)
                                        success = false;
                                }
                                else
                                {
                                    if (BarCatalog.CheckPathGroup(rebarIndex, points[j].X, points[j].Z, points[j].Kind) == false)
                                        success = false;
                                }

                            }

                        }


                    }
                    if (!success)
                        extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorStirrupGener(), REXErrorLevel.Not_OK);
                }

                // Success here holds the last phase that set it. With generateSecondary it is the
                // secondary-stirrup result; without it, the stirrup result when added bars are
                // enabled, and otherwise the PartCount test. For example, no parts, disabled added
                // bars and no secondary give this error.
                if (!success)
                    extension.ReportError(REX.DReinfColumn.Resources.Strings.Texts.ErrorDowelGener(), REXErrorLevel.Not_OK);

            }
            catch (Exception ex)
            {
                // Any exception ends all remaining phases, and its message is reported as a single
                // error.
                extension.ReportError(ex.Message, REXErrorLevel.Not_OK);
            }

        }

        /// <summary>
        /// Places the mounting parts of the column in the model.
        /// </summary>
        /// <param name="REXExtension">Extension</param>
        private void ProcessMountingParts(ColumnReinforcementExtension REXExtension)
        {

            try
            {
                // Parts are placed in list order; an exception stops the loop, and parts placed
                // before it stay in the model.
                List<MountingPart> lMountingPart = REXExtension.GetExtensionData().MountingList.Parts;

                for (int i = 0; i < lMountingPart.Count; i++)
                {
                    ModelView.PlaceMountingPart(lMountingPart[i]);
                }
            }
            catch(Exception ex)
            {
                REXExtension.ReportError(ex.Message, REXErrorLevel.Not_OK);
            }
        }

        /// <summary>
        /// Hands the column parameters over to the RCad dialog when the extension runs in RCad.
        /// </summary>
        /// <param name="sectionParams">geometric parameters of column</param>
        /// <param name="bars">bars of the column</param>
        /// <param name="reinforcement">sectional reinforcement of column</param>
        /// <param name="extension">Extension</param>
        /// <returns>True if the extension runs in RCad</returns>
        private bool TryRunInRCad(Sections.SectionData sectionParams, Rcad.Common.RCAD_DB_Bar[] bars, SectionModels.SectionData reinforcement, ColumnReinforcementExtension extension)
        {
            
            // Only a run context equal to "RCad" (ordinal, case-sensitive string comparison) takes
            // this path; otherwise nothing is done and false is returned.
            if (extension.ExtensionContext.Control.RunContext == "RCad")
            {
                if (this.ShowProgress)
                {
                    // Progress is shown with zero steps because the dialog does the work, not a
                    // counted loop.
                    extension.System.SystemBase.Tools.Prograss.Show (0);
                    extension.System.SystemBase.Tools.Prograss.Header = REX.DReinfColumn.Resources.Strings.Texts.ProgressHeader();
                    extension.System.SystemBase.Tools.Prograss.Text = REX.DReinfColumn.Resources.Strings.Texts.ProgressGenerated();
                }

                SortedList parameters = new SortedList();
                // IsSymmetric is set from RobotSettings.FormworkOnly before the section is stored
                // in the parameter list.
                sectionParams.IsSymmetric = RobotSettings.FormworkOnly;

                // SortedList orders entries by key and throws on a duplicate key, so each of the
                // three keys is added exactly once.
                parameters.Add("COLPARAM", sectionParams);
                parameters.Add("REINFORCEMENT", reinforcement);
                parameters.Add("BARPARAM", bars);

                RcadExport.ParameterDialogLauncher launcher = new RcadExport.ParameterDialogLauncher(extension);
                // The launcher receives the whole parameter list; true is returned after Run
                // returns, to tell the caller the RCad path was taken.
                launcher.Run(parameters);

                return true;
            }

            return false;
        }

        #region private functions
        /// <summary>
        /// Start kind is Down when StartIndex is negative, otherwise Up; end kind is Up when
        /// EndIndex is negative, otherwise Down. For example, StartIndex -1 and EndIndex 2 give
        /// Down and Down. The result is always true.
        /// </summary>
        private bool GetBarEnds(RebarGeometry.PointPattern pattern, out ItemKind startKind, out ItemKind endKind)
        {
            startKind = ItemKind.Up;
            endKind = ItemKind.Down;

            if (pattern.StartIndex < 0) startKind = ItemKind.Down;
            if (pattern.EndIndex < 0) endKind = ItemKind.Up;

            return true;
        }

        /// <summary>
        /// Applies the same sign rule as GetBarEnds to a stirrup's start and end indices; the
        /// result is always true.
        /// </summary>
        private bool GetHookEnds(GeometryModel.GeometryState geometry, out ItemKind startKind, out ItemKind endKind)
        {
            startKind = ItemKind.Up;
            endKind = ItemKind.Down;

            if (geometry.StartIndex < 0) startKind = ItemKind.Down;
            if (geometry.EndIndex < 0) endKind = ItemKind.Up;
            
            return true;
        }

        /// <summary>
        /// Starts from the same sign rule, then swaps both kinds between Up and Down when
        /// geometry.StartPoint differs from the unit direction by more than 1e-3 in any component.
        /// </summary>
        private bool GetAlignedHookEnds(GeometryModel.GeometryState geometry, out ItemKind startKind, out ItemKind endKind, double[] direction)
        {
            startKind = ItemKind.Up;
            endKind = ItemKind.Down;

            if (geometry.StartIndex < 0) startKind = ItemKind.Down;
            if (geometry.EndIndex < 0) endKind = ItemKind.Up;

            REXGeomUtilityBase.UnitVector(geometry.StartPoint);
            // Only the normalized direction is used in the comparison. For example, {0, 0, 2}
            // becomes {0, 0, 1}, so a start point of {0, 0, 1} keeps the kinds and {1, 0, 0} swaps
            // them.
            double[] unitDirection = REXGeomUtilityBase.UnitVector(direction);

            if (Math.Abs(geometry.StartPoint[0] - unitDirection[0]) > 1e-3
                || Math.Abs(geometry.StartPoint[1] - unitDirection[1]) > 1e-3
                || Math.Abs(geometry.StartPoint[2] - unitDirection[2]) > 1e-3)
            {
                if (startKind == ItemKind.Down)
                    startKind = ItemKind.Up;
                else
                    startKind = ItemKind.Down;

                if (endKind == ItemKind.Down)
                    endKind = ItemKind.Up;
                else
                    endKind = ItemKind.Down;

            }


            return true;
        }
        /// <summary>
        /// Counts every point in the non-null cells of each part, then adds the node and edge
        /// counts. For example, two cells of 4 points, 2 nodes and 1 edge give 11; null cells add
        /// nothing.
        /// </summary>
        private int CountBars(SectionModels.SectionData reinforcement)
        {
            int count = 0;

            for (int i = 0; i < reinforcement.PartCount; i++)
            {
                ProfilePoint[] cell = reinforcement.Cells[i];
                if (cell != null) count += cell.Length;


            }
            count += reinforcement.NodeCount;
            count += reinforcement.EdgeCount;

            return count;
        }
        #endregion
        #endregion   

    }
}

#pragma warning restore 1591
