/*
 * Matches or adds bar definitions in a layout's record table, fills bar sizes from Revit bar types
 * or from the REX family database, and places the bars, stirrups, extra bars and zones of a column
 * section through a RebarPlacer. FindOrAddBar keeps layout.Segments and the bars array in step, so
 * record k and bar k describe the same bar. The write methods read those records by each element's
 * variant or kind and record every placed object in the extension data's AddedBars. The update
 * method places the existing secondary reinforcement again without adding it to any list.
 */
using System;
using System.IO;
using System.Windows.Forms;

using Rcad.Common;

namespace RebarExport {
   internal partial class ColumnRebarExtension : REX.Common.REXExtensionObject, App.Dialogs.IDialogHandler {
      /// <summary>
      /// Returns the index of the record that matches this bar set, bend and hook pair, appending a
      /// new record and bar when none matches. Both arrays are passed by ref because a miss
      /// replaces them with copies one element longer. The caller's bars and layout.Segments must
      /// already have the same length, since the copy loop reads Segments up to bars.Length.
      /// </summary>
      private int FindOrAddBar(ref RebarData.BarLayout layout, ref RCAD_DB_Bar[] bars, bool isStirrup, RebarModel.BarSet barSet, GroupedUnitModel.RebarBend bend, PlainUnitModel.RebarHook startHook, PlainUnitModel.RebarHook endHook)
      {
         double diameter = barSet.Diameter();
         double bendDiameter = 0.0;
         // Longitudinal bars use the bend's bar bend diameter and stirrups its stirrup diameter,
         // so the same bend can yield two different records.
         if (!isStirrup) {
            bendDiameter = bend.GetBendDiameter();
         }
         else {
            bendDiameter = bend.GetStirrupDiameter();
         }
         double hookBendDiameter = bend.GetBendHookDiameter();
         int startAngle = 0;
         if (startHook != null) {
            // Hook angles arrive in radians and are stored as whole degrees. For example, π/2
            // gives 90 and 3π/4 gives 135. A missing hook counts as 0 degrees.
            startAngle = (int)Math.Round(startHook.GetAngle() * 180.0 / Math.PI);
         }
         int endAngle = 0;
         if (endHook != null) {
            endAngle = (int)Math.Round(endHook.GetAngle() * 180.0 / Math.PI);
         }
         int index = -1;
         if (layout.Segments != null) {
            for (int k = 0; k < layout.Segments.Length; k++) {
               // A record matches only if all five numbers agree within Tolerance and the material
               // names are equal. The fields hold these values as LowerBound = bar diameter,
               // Tolerance = bend diameter, UpperBound = hook bend diameter, Precision = start
               // angle and Order = end angle.
               if (Math.Abs(layout.Segments[k].LowerBound - diameter) < Tolerance && Math.Abs(layout.Segments[k].Tolerance - bendDiameter) < Tolerance && Math.Abs(layout.Segments[k].UpperBound - hookBendDiameter) < Tolerance && Math.Abs(layout.Segments[k].Precision - startAngle) < Tolerance && Math.Abs(layout.Segments[k].Order - endAngle) < Tolerance && layout.Segments[k].Name == bend.GetMaterial().GetName()) {
                  return k;
               }
            }
         }
         if (index == -1) {
            // The new record goes at the end. With three existing bars, index becomes 3 and both
            // new arrays get four slots. A null bars array starts the table at index 0.
            index = (bars != null) ? bars.Length : 0;
            RCAD_DB_Bar[] newBars = new RCAD_DB_Bar[index + 1] ;
            ParameterValues.ParameterRecord[] newRecords = new ParameterValues.ParameterRecord[index + 1] ;
            // Existing bars and records are copied across, so indices returned by earlier calls
            // stay valid after the arrays are replaced.
            for (int k = 0; k < index; k++) {
               newBars[k] = bars[k];
               newRecords[k] = layout.Segments[k];
            }
            newRecords[index].LowerBound = diameter;
            newRecords[index].Tolerance = bendDiameter;
            newRecords[index].UpperBound = hookBendDiameter;
            newRecords[index].Name = bend.GetMaterial().GetName();
            // The hook objects and the bar set themselves are kept in the record, so later
            // placement can read them back by index.
            newRecords[index].CurrentValue = startHook;
            newRecords[index].LimitValue = endHook;
            newRecords[index].DefaultValue = barSet;
            newRecords[index].Precision = startAngle;
            newRecords[index].Order = endAngle;
            if (startHook != null) {
               // The hook length is looked up only for a hook that is present. Otherwise Scale
               // (start) and Weight (end) keep their default value.
               newRecords[index].Scale = BarCatalog.GetHookLength(startHook.GetAngle(), barSet.GetValue(), bend.GetMaterial().GetName(), isStirrup);
            }
            if (endHook != null) {
               newRecords[index].Weight = BarCatalog.GetHookLength(endHook.GetAngle(), barSet.GetValue(), bend.GetMaterial().GetName(), isStirrup);
            }
            // The new bar's sizes come from the family database for this bar size and steel, not
            // from the record just built.
            LoadFamilyDimensions(ref newBars[index], barSet, bend);
            // The ref arrays are swapped only after the new entries are filled, so the caller
            // never sees a half-built record.
            bars = newBars;
            layout.Segments = newRecords;
         }
         return index;
      }
      /// <summary>
      /// Fills a bar's sizes from a Revit bar type and rebar style, converting each value with
      /// GetUcParameterValue under the named unit key. A bar type whose catalog diameter is exactly
      /// 0 leaves the bar unchanged.
      /// </summary>
      private void SetBarDimensions(ref RCAD_DB_Bar bar, string steel, Autodesk.Revit.DB.Structure.RebarStyle style, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookType)
      {
         double diameter = BarCatalog.GetBarDiameter(barType);
         if (diameter != 0.0) {
            SteelData.SteelMaterial material = BarCatalog.GetSteelMaterial(barType);
            bar.Diameter = GetUcParameterValue(diameter, "UC_SectionDiam");
            // The bar, stirrup and hook bend former diameters all end up with the same style-based
            // value here.
            bar.BarBendFormerDiam = GetUcParameterValue(BarCatalog.GetBendDiameterByStyle(barType, style), "UC_Coeff");
            bar.StirrupBendFormerDiam = bar.BarBendFormerDiam;
            bar.HookBendFormerDiam = GetUcParameterValue(BarCatalog.GetBendDiameterByStyle(barType, style), "UC_Coeff");
            bar.Steel = steel;
            // The cross-section area of a round bar is πd²/4. For example, d = 0.02 gives about
            // 0.000314. Mass is that area times the steel density, or 0 when the catalog returns
            // no material.
            double area = Math.PI * diameter * diameter / 4.0;
            bar.Mass = (material != null) ? material.GetDensity() : 0.0;
            bar.Mass = GetUcParameterValue(bar.Mass * area, "UC_ForceDistLen");
            // The 90, 180 and 135 degree hook lengths are each worked out from the bar type, the
            // hook type and the raw, unconverted diameter.
            bar.BarHookLen90 = GetRightAngleHookLength(barType, hookType, diameter);
            bar.BarHookLen180 = GetHalfTurnHookLength(barType, hookType, diameter);
            bar.BarHookLen135 = GetDiagonalHookLength(barType, hookType, diameter);
         }
      }
      /// <summary>
      /// Reads the bar family for this steel and bar size from the REX content database and copies
      /// its diameter, bend diameters and 90/135/180 hook lengths into the bar. When no family is
      /// found, the bar keeps its earlier values.
      /// </summary>
      private void LoadFamilyDimensions(ref RCAD_DB_Bar bar, RebarModel.BarSet barSet, GroupedUnitModel.RebarBend bend)
      {
         REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
         // With this access mode, the converter may read the database or create it in the user
         // path when it is not there yet.
         converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.IfNotExistsTryReadAndCreateInUserPath;
         REX.ContentGenerator.Families.REXRebarBarTypeDescription description = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(BarCatalog.DatabaseName);
         description.Directory = BarCatalog.HookAngles();
         description.Steel = bend.GetMaterial().GetName();
         description.BarSize = barSet.GetValue();
         REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Undefined, REX.ContentGenerator.Families.EMaterial.Undefined, REX.ContentGenerator.Families.ECategoryType.Api_Category_ReinforcingBars);
         if (family != null) {
            REX.ContentGenerator.Families.REXFamilyType_RebarBarType barFamily = (family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
            bar.Diameter = GetUcParameterValue(barFamily.Parameters.BarDiameter, "UC_SectionDiam");
            bar.Steel = description.Steel;
            bar.BarBendFormerDiam = GetUcParameterValue(barFamily.Parameters.StandardBendDiamBar, "UC_Coeff");
            bar.StirrupBendFormerDiam = GetUcParameterValue(barFamily.Parameters.StirrupBendDiamBar, "UC_Coeff");
            bar.HookBendFormerDiam = GetUcParameterValue(barFamily.Parameters.StandardBendDiamHook, "UC_Coeff");
            // Hook lengths are converted under the same unit key as the diameter, while the bend
            // diameters use the coefficient key.
            bar.BarHookLen90 = GetUcParameterValue(barFamily.Parameters.BarHook.Angle90, "UC_SectionDiam");
            bar.BarHookLen135 = GetUcParameterValue(barFamily.Parameters.BarHook.Angle135, "UC_SectionDiam");
            bar.BarHookLen180 = GetUcParameterValue(barFamily.Parameters.BarHook.Angle180, "UC_SectionDiam");
         }
         description = null;
         // The converter is closed after every lookup, whether or not a family was found.
         converter.Close();
      }
      /// <summary>
      /// Writes the section with the default bar library name.
      /// </summary>
      private bool WriteLayout(SectionModels.SectionData section, RebarData.BarLayout layout)
      {
         return WriteLayoutNamed(section, layout, BarCatalog.BarLibraryName);
      }
      /// <summary>
      /// Places every node bar, stirrup and edge bar of the section, adds zones for its cells, and
      /// appends each placed object to the extension data's AddedBars. It always returns true once
      /// it reaches the end.
      /// </summary>
      private bool WriteLayoutNamed(SectionModels.SectionData section, RebarData.BarLayout layout, string libraryName)
      {
         ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = ThisExtension as ColumnReinforcement.Calculation.ColumnReinforcementExtension;
         ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
         // One placer serves all four groups and is released only after the last group.
         RebarPlacement.RebarPlacer placer = new RebarPlacement.RebarPlacer(libraryName, BarCatalog.HookAngles());
         REX.ContentGenerator.Families.REXFamilyType_RebarBarType barFamily = null;
         REX.ContentGenerator.Families.REXFamilyType_RebarHook startHookFamily = null;
         REX.ContentGenerator.Families.REXFamilyType_RebarHook endHookFamily = null;
         Autodesk.Revit.DB.Structure.RebarBarType barType = null;
         Autodesk.Revit.DB.Structure.RebarHookType startHookType = null;
         Autodesk.Revit.DB.Structure.RebarHookType endHookType = null;
         if (section.Nodes != null) {
            string previousLabel = "";
            for (int k = 0; k < section.Nodes.Length; k++) {
               RebarBars.RebarBar bar = new RebarBars.RebarBar(section.Nodes[k]);
               RebarGeometry.PointPattern pattern = bar.GetShapeData();
               // Bar and hook types are resolved once, from the record of the first element in
               // each group. Every later element in that group reuses them, even if its own
               // variant points at another record.
               if (k == 0) {
                  barType = (layout.Segments[pattern.Variant].DefaultValue as Autodesk.Revit.DB.Structure.RebarBarType);
                  startHookType = (layout.Segments[pattern.Variant].CurrentValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  endHookType = (layout.Segments[pattern.Variant].LimitValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  BarCatalog.GetREXFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
               }
               placer.ConfigureRebarHooks(bar, startHookFamily, endHookFamily);
               // Each bar is tagged with the label of the bar placed just before it. The first bar
               // gets an empty string.
               placer.PlaceRebarWithHooksAndTag(bar, barFamily, startHookFamily, endHookFamily, previousLabel);
               data.AddedBars.Bars().Add(bar);
               previousLabel = bar.Label;
            }
         }
         if (section.Parts != null) {
            string previousMark = "";
            for (int k = 0; k < section.Parts.Length; k++) {
               Stirrups.StirrupShape stirrup = new Stirrups.StirrupShape(section.Parts[k]);
               GeometryModel.GeometryState geometry = stirrup.GetGeometryState();
               if (k == 0) {
                  barType = (layout.Segments[geometry.Kind].DefaultValue as Autodesk.Revit.DB.Structure.RebarBarType);
                  startHookType = (layout.Segments[geometry.Kind].CurrentValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  endHookType = (layout.Segments[geometry.Kind].LimitValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  BarCatalog.GetREXFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
               }
               placer.ConfigureStirrupHooks(stirrup, startHookFamily, endHookFamily);
               // Stirrups are placed with the tag flag off when the layout type is 3, and on for
               // any other type.
               placer.PlaceBarWithHooksAndTagFlag(stirrup, barFamily, startHookFamily, endHookFamily, previousMark, !(extension.GetExtensionData().BarLayout.LayoutType == 3));
               data.AddedBars.Stirrups().Add(stirrup);
               previousMark = stirrup.Mark;
            }
         }
         // Edge bars go into the extra bar list and are placed without a tag or a previous label.
         if (section.Edges != null) {
            for (int k = 0; k < section.Edges.Length; k++) {
               RebarBars.RebarBar edgeBar = new RebarBars.RebarBar(section.Edges[k]);
               RebarGeometry.PointPattern pattern = edgeBar.GetShapeData();
               if (k == 0) {
                  barType = (layout.Segments[pattern.Variant].DefaultValue as Autodesk.Revit.DB.Structure.RebarBarType);
                  startHookType = (layout.Segments[pattern.Variant].CurrentValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  endHookType = (layout.Segments[pattern.Variant].LimitValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  BarCatalog.GetREXFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
               }
               placer.ConfigureRebarHooks(edgeBar, startHookFamily, endHookFamily);
               placer.PlaceRebarWithHooks(edgeBar, barFamily, startHookFamily, endHookFamily);
               data.AddedBars.ExtraBars().Add(edgeBar);
            }
         }
         // Cells are only wrapped as zones and stored; nothing is placed for them.
         if (section.Cells != null) {
            for (int k = 0; k < section.Cells.Length; k++) {
               App.Zoning.ZoneLayout zone = new App.Zoning.ZoneLayout(section.Cells[k]);
               data.AddedBars.Zones().Add(zone);
            }
         }
         placer.Release();
         return true;
      }
      /// <summary>
      /// Works like WriteLayoutNamed, but looks up the bar family in the REX database by steel and
      /// bar size instead of reading Revit types from the records. The hook families are fresh,
      /// empty objects. The records' DefaultValue is read here as a RebarModel.BarSet.
      /// </summary>
      private bool WriteLayoutFamilies(SectionModels.SectionData section, RebarData.BarLayout layout, string libraryName)
      {
         ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = ThisExtension as ColumnReinforcement.Calculation.ColumnReinforcementExtension;
         ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
         RebarPlacement.RebarPlacer placer = new RebarPlacement.RebarPlacer(libraryName, BarCatalog.HookAngles());
         REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
         converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.IfNotExistsTryReadAndCreateInUserPath;
         REX.ContentGenerator.Families.REXRebarBarTypeDescription description = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(BarCatalog.DatabaseName);
         description.Directory = BarCatalog.HookAngles();
         REX.ContentGenerator.Families.REXFamilyType_RebarBarType barFamily = null;
         REX.ContentGenerator.Families.REXFamilyType_RebarHook startHookFamily = null;
         REX.ContentGenerator.Families.REXFamilyType_RebarHook endHookFamily = null;
         RebarModel.BarSet barSet = null;
         GroupedUnitModel.RebarBend bend = null;
         if (section.Nodes != null) {
            string previousLabel = "";
            for (int k = 0; k < section.Nodes.Length; k++) {
               RebarBars.RebarBar bar = new RebarBars.RebarBar(section.Nodes[k]);
               RebarGeometry.PointPattern pattern = bar.GetShapeData();
               if (k == 0) {
                  barSet = (layout.Segments[pattern.Variant].DefaultValue as RebarModel.BarSet);
                  // Each group takes its steel from a different source. Node bars use the top bar
                  // selection, stirrups the layout's main bar, and edge bars the bottom bar
                  // selection.
                  bend = data.SectionParams.TopBarSelected;
                  description.Steel = bend.GetMaterial().GetName();
                  description.BarSize = barSet.GetValue();
                  REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Undefined, REX.ContentGenerator.Families.EMaterial.Undefined, REX.ContentGenerator.Families.ECategoryType.Api_Category_ReinforcingBars);
                  barFamily = (family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
                  startHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                  endHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
               }
               placer.ConfigureRebarHooks(bar, startHookFamily, endHookFamily);
               // In this method the tag flag is applied to the node bars, not the stirrups. Node
               // bars go untagged when the layout type is 3.
               placer.PlaceRebarWithHooksAndTagFlag(bar, barFamily, startHookFamily, endHookFamily, previousLabel, !(extension.GetExtensionData().BarLayout.LayoutType == 3));
               data.AddedBars.Bars().Add(bar);
               previousLabel = bar.Label;
            }
         }
         if (section.Parts != null) {
            string previousMark = "";
            for (int k = 0; k < section.Parts.Length; k++) {
               Stirrups.StirrupShape stirrup = new Stirrups.StirrupShape(section.Parts[k]);
               GeometryModel.GeometryState geometry = stirrup.GetGeometryState();
               if (k == 0) {
                  barSet = (layout.Segments[geometry.Kind].DefaultValue as RebarModel.BarSet);
                  bend = data.BarLayout.MainBar;
                  description.Steel = bend.GetMaterial().GetName();
                  description.BarSize = barSet.GetValue();
                  REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Undefined, REX.ContentGenerator.Families.EMaterial.Undefined, REX.ContentGenerator.Families.ECategoryType.Api_Category_ReinforcingBars);
                  barFamily = (family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
                  startHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                  endHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
               }
               placer.ConfigureStirrupHooks(stirrup, startHookFamily, endHookFamily);
               placer.PlaceBarWithHooksAndTag(stirrup, barFamily, startHookFamily, endHookFamily, previousMark);
               data.AddedBars.Stirrups().Add(stirrup);
               previousMark = stirrup.Mark;
            }
         }
         if (section.Edges != null) {
            string previousLabel = "";
            for (int k = 0; k < section.Edges.Length; k++) {
               RebarBars.RebarBar edgeBar = new RebarBars.RebarBar(section.Edges[k]);
               RebarGeometry.PointPattern pattern = edgeBar.GetShapeData();
               if (k == 0) {
                  barSet = (layout.Segments[pattern.Variant].DefaultValue as RebarModel.BarSet);
                  bend = data.SectionParams.BottomBarSelected;
                  description.Steel = bend.GetMaterial().GetName();
                  description.BarSize = barSet.GetValue();
                  REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Undefined, REX.ContentGenerator.Families.EMaterial.Undefined, REX.ContentGenerator.Families.ECategoryType.Api_Category_ReinforcingBars);
                  barFamily = (family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
                  startHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                  endHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
               }
               placer.ConfigureRebarHooks(edgeBar, startHookFamily, endHookFamily);
               // Unlike WriteLayoutNamed, edge bars here are tagged and chained by label like the
               // node bars.
               placer.PlaceRebarWithHooksAndTag(edgeBar, barFamily, startHookFamily, endHookFamily, previousLabel);
               data.AddedBars.ExtraBars().Add(edgeBar);
               previousLabel = edgeBar.Label;
            }
         }
         if (section.Cells != null) {
            for (int k = 0; k < section.Cells.Length; k++) {
               App.Zoning.ZoneLayout zone = new App.Zoning.ZoneLayout(section.Cells[k]);
               data.AddedBars.Zones().Add(zone);
            }
         }
         // The converter is closed before the placer is released. Both stay open for the whole
         // placement.
         converter.Close();
         placer.Release();
         return true;
      }
      /// <summary>
      /// Updates the layout with the default bar library name.
      /// </summary>
      private bool UpdateLayout(RebarData.BarLayout layout)
      {
         return UpdateLayoutNamed(layout, BarCatalog.BarLibraryName);
      }
      /// <summary>
      /// Places the bars and stirrups of the secondary reinforcement set again. It resolves types
      /// for each element instead of once per group and adds nothing to AddedBars. It always
      /// returns true once it reaches the end.
      /// </summary>
      private bool UpdateLayoutNamed(RebarData.BarLayout layout, string libraryName)
      {
         ColumnReinforcement.Calculation.ColumnReinforcementExtension extension = ThisExtension as ColumnReinforcement.Calculation.ColumnReinforcementExtension;
         ReinforcedColumn.ColumnReinforcementData data = extension.GetExtensionData();
         RebarPlacement.RebarPlacer placer = new RebarPlacement.RebarPlacer(libraryName, BarCatalog.HookAngles());
         REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
         converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.IfNotExistsTryReadAndCreateInUserPath;
         REX.ContentGenerator.Families.REXRebarBarTypeDescription description = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(BarCatalog.DatabaseName);
         description.Directory = BarCatalog.HookAngles();
         REX.ContentGenerator.Families.REXFamilyType_RebarBarType barFamily = null;
         REX.ContentGenerator.Families.REXFamilyType_RebarHook startHookFamily = null;
         REX.ContentGenerator.Families.REXFamilyType_RebarHook endHookFamily = null;
         Autodesk.Revit.DB.Structure.RebarBarType barType = null;
         Autodesk.Revit.DB.Structure.RebarHookType startHookType = null;
         Autodesk.Revit.DB.Structure.RebarHookType endHookType = null;
         RebarModel.BarSet barSet = null;
         GroupedUnitModel.RebarBend bend = null;
         ReinforcedColumn.ColumnReinforcementData.ReinforcementSet reinforcement = data.SecondaryReinf;
         // A null set, a null list or an empty list skips the group entirely.
         if (reinforcement != null && reinforcement.Bars() != null && reinforcement.Bars().Count > 0) {
            for (int k = 0; k < reinforcement.Bars().Count; k++) {
               RebarBars.RebarBar bar = reinforcement.Bars()[k];
               RebarGeometry.PointPattern pattern = bar.GetShapeData();
               // barSet is cleared on every pass, so the choice between a database family and a
               // layout record is made separately for each bar.
               barSet = null;
               if (data.IsExtended()) {
                  // In extended mode a shape name is first found from the pattern's radius and
                  // label, then the bar set and bend for that name. A hit takes the family from
                  // the database using that bend's steel.
                  barSet = FindShapeByName(FindShapeNameByLength(pattern.Radius, pattern.Label), pattern.Label, out bend);
                  if (barSet != null) {
                     description.Steel = bend.GetMaterial().GetName();
                     description.BarSize = barSet.GetValue();
                     REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Undefined, REX.ContentGenerator.Families.EMaterial.Undefined, REX.ContentGenerator.Families.ECategoryType.Api_Category_ReinforcingBars);
                     barFamily = (family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
                     startHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                     endHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                  }
               }
               // Without a hit, or outside extended mode, the types come from the layout record at
               // the bar's variant, as in WriteLayoutNamed.
               if (barSet == null) {
                  barType = (layout.Segments[pattern.Variant].DefaultValue as Autodesk.Revit.DB.Structure.RebarBarType);
                  startHookType = (layout.Segments[pattern.Variant].CurrentValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  endHookType = (layout.Segments[pattern.Variant].LimitValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  BarCatalog.GetREXFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
               }
               placer.ConfigureRebarHooks(bar, startHookFamily, endHookFamily);
               // Updated elements are placed without tags or previous labels.
               placer.PlaceRebarWithHooks(bar, barFamily, startHookFamily, endHookFamily);
            }
         }
         if (reinforcement != null && reinforcement.Stirrups() != null && reinforcement.Stirrups().Count > 0) {
            for (int k = 0; k < reinforcement.Stirrups().Count; k++) {
               Stirrups.StirrupShape stirrup = reinforcement.Stirrups()[k];
               GeometryModel.GeometryState geometry = stirrup.GetGeometryState();
               barSet = null;
               if (data.IsExtended()) {
                  // Stirrups use the geometry's OriginX and label for the shape lookup, where bars
                  // use the radius.
                  barSet = FindShapeByName(FindShapeNameByLength(geometry.OriginX, geometry.Label), geometry.Label, out bend);
                  if (barSet != null) {
                     description.Steel = bend.GetMaterial().GetName();
                     description.BarSize = barSet.GetValue();
                     REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Undefined, REX.ContentGenerator.Families.EMaterial.Undefined, REX.ContentGenerator.Families.ECategoryType.Api_Category_ReinforcingBars);
                     barFamily = (family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
                     startHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                     endHookFamily = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
                  }
               }
               if (barSet == null) {
                  barType = (layout.Segments[geometry.Kind].DefaultValue as Autodesk.Revit.DB.Structure.RebarBarType);
                  startHookType = (layout.Segments[geometry.Kind].CurrentValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  endHookType = (layout.Segments[geometry.Kind].LimitValue as Autodesk.Revit.DB.Structure.RebarHookType);
                  BarCatalog.GetREXFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
               }
               placer.ConfigureStirrupHooks(stirrup, startHookFamily, endHookFamily);
               placer.PlaceBarWithHooks(stirrup, barFamily, startHookFamily, endHookFamily);
            }
         }
         // The converter is closed here, as in WriteLayoutFamilies.
         converter.Close();
         // The placer is released last, after every bar and stirrup of the set has been placed.
         placer.Release();
         return true;
      }
   }
}
