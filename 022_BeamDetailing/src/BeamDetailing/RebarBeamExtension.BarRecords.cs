/*
 * Gives beam bars and stirrups indices into a shared table of steel records, and turns a computed
 * reinforcement object into built rebar families and grouped beam data. AssignRecordIndices
 * resolves each bar's size, material and hooks and calls FindOrAddRecord, which reuses a matching
 * record or appends one to both parallel arrays: parameters.Records and dbBars. FindOrAddBar does
 * the same lookup for bar and hook types passed in directly. ExportBarsNamed later reads those
 * record indices back to pick the bar and hook family types for each group of bars, builds each
 * bar through RebarFamilyBuilder and adds it to the beam data's load-case lists.
 */
using System;
using System.Collections.Generic;
using BarItems;
using BarNorms;
using CurvedShapes;
using DetailModels;
using HookModels;
using NamedItems;
using ProgressTracking;
using RebarFamilies;
using RebarHooks;
using RebarMaterials;
using DesignModes;

namespace BeamDetailing
{
    using PlacementModels;
    internal partial class RebarBeamExtension : REX.Common.REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Stamps a record index onto every bar and stirrup, creating records in parameters and
        /// dbBars as needed. Both arrays can grow during the call, which is why they are passed by
        /// ref. Bars are matched with isStirrup false and stirrups with true, so the two kinds can
        /// end up on different records even when size and steel agree.
        /// </summary>
        private void AssignRecordIndices(ref List<BarHookData> bars,
                                ref List<RebarPlacement> stirrups,
                                ref List<NamedItem> extraItems,
                                ref BarLists.SteelParameters parameters,
                                ref Rcad.Common.RCAD_DB_Bar[] dbBars)
        {
            // Updated entries are collected here and copied back at the end rather than written
            // into the lists being enumerated.
            List<BarHookData> updatedBars = new List<BarHookData>();
            List<RebarPlacement> updatedStirrups = new List<RebarPlacement>();

            BarItem barItem = null;
            MaterialItem material = null;
            HookItem startHook = null;
            HookItem endHook = null;

            // The material variable is set by GetRebarShapeByDir through its out parameter and
            // reused for every iteration, so each call overwrites the previous bar's material.
            foreach (BarHookData item in bars)
            {
                // The entry is copied into a local so its RecordIndex can be assigned; the foreach
                // iteration variable itself cannot be assigned to.
                BarHookData bar = item;
                // The bar size is first resolved from diameter and steel, then turned into a shape
                // item together with the matching material.
                barItem = GetRebarShapeByDir(ResolveBarSize(bar.Diameter, bar.Steel), bar.Steel, out material);
                startHook = SetStayPadType(bar.StartHook);
                endHook = SetStayPadType(bar.EndHook);

                // Returns either the index of an existing record whose diameters, hook angles and
                // steel all match, or the index of a record appended at the end of the table.
                bar.RecordIndex = FindOrAddRecord(ref parameters, ref dbBars,
                                                   false, barItem, material, startHook, endHook);

                updatedBars.Add(bar);
            }

            // Stirrups follow the same steps as bars, except that isStirrup is true, which selects
            // the stirrup bend diameter from the material.
            foreach (RebarPlacement item in stirrups)
            {
                RebarPlacement stirrup = item;

                barItem = GetRebarShapeByDir(ResolveBarSize(stirrup.Diameter, stirrup.Steel), stirrup.Steel, out material);
                startHook = SetStayPadType(stirrup.StartHook);
                endHook = SetStayPadType(stirrup.EndHook);

                stirrup.RecordIndex = FindOrAddRecord(ref parameters, ref dbBars,
                                                    true, barItem, material, startHook, endHook);

                updatedStirrups.Add(stirrup);
            }

            // The caller's list objects are cleared and refilled instead of replaced, so any other
            // reference to the same lists also sees the updated indices.
            stirrups.Clear();
            bars.Clear();
            foreach (BarHookData bar in updatedBars)
                bars.Add(bar);
            foreach (RebarPlacement stirrup in updatedStirrups)
                stirrups.Add(stirrup);
        }

        /// <summary>
        /// Loads every bar held in BarCollection in index order and passes the same progress
        /// tracker to each load.
        /// </summary>
        private void LoadBars(ref ProgressTracker tracker)
        {
            for (int i = 0; i < BarCollection.GetCount(); i++)
            {
                BarCollection.LoadBar(i, tracker);
            }

        }

        /// <summary>
        /// Finds the record matching a bar type, its style and its start and end hook types, or
        /// appends a new one, and returns its index. The new record's parallel dbBars entry is
        /// filled by ApplyBarProperties. Unlike FindOrAddRecord, this method also updates
        /// parameters.RecordCount.
        /// </summary>
        private Int32 FindOrAddBar(ref BarLists.SteelParameters parameters,
                                ref Rcad.Common.RCAD_DB_Bar[] dbBars,
                                String steel, Autodesk.Revit.DB.Structure.RebarStyle style,
                                Autodesk.Revit.DB.Structure.RebarBarType barType,
                                Autodesk.Revit.DB.Structure.RebarHookType startHookType,
                                Autodesk.Revit.DB.Structure.RebarHookType endHookType)
        {
            // A steel name equal to the form's null-material text is replaced by the material name
            // read from the bar type.
            if (steel == REX.DReinfBeam.Resources.Strings.Texts.FormTypeMaterialNull())
            {
                steel = BarLookup.GetMaterialName(barType);
            }
            // If the bar type has no material name either, the empty-material text is stored, so
            // the record never carries an empty steel name.
            if (steel == "")
                steel = REX.DReinfBeam.Resources.Strings.Texts.EmptyMaterial();

            Double diameter = BarLookup.GetBarDiameter(barType);
            Double bendDiameter = BarLookup.GetBendDiameter(barType, style);
            // For these bar types the hook bend diameter is taken to be the same as the bar bend
            // diameter.
            Double hookBendDiameter = bendDiameter;
            // Hook angles come back in radians and are rounded to whole degrees, e.g. π/2 gives
            // 90.0 and stores 90, while 2.356 gives 134.99 and stores 135.
            Int32 startAngle = (Int32)Math.Round(BarLookup.GetHookAngle(startHookType) * 180 / Math.PI);
            Int32 endAngle = (Int32)Math.Round(BarLookup.GetHookAngle(endHookType) * 180 / Math.PI);

            // The index stays at -1 unless a new record is created, because a match returns
            // straight out of the loop below.
            Int32 index = -1;

            if (parameters.Records != null)
            {
                for (Int32 k = 0; k < parameters.Records.Length; k++)
                {
                    // Every field must agree within AngleTolerance, the same tolerance being used
                    // for diameters and angles, and the steel name must match exactly. The first
                    // record that matches wins.
                    if (Math.Abs(parameters.Records[k].Diameter - diameter) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].BendDiameter - bendDiameter) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].HookBendDiameter - hookBendDiameter) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].StartHookAngle - startAngle) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].EndHookAngle - endAngle) < AngleTolerance && parameters.Records[k].Steel == steel)
                    {
                        return k;
                    }

                }
            }

            // This branch runs whenever the search loop did not return.
            if (index == -1)
            {
                // The new slot goes at the end of dbBars. The copy loop reads dbBars and
                // parameters.Records with the same index, so the two arrays must stay the same
                // length. When dbBars is null the table starts with one entry at index 0.
                index = dbBars != null ? dbBars.Length : 0;

                Rcad.Common.RCAD_DB_Bar[] newBars = new Rcad.Common.RCAD_DB_Bar[index + 1];
                BarNormResult[] newRecords = new BarNormResult[index + 1];

                // Both arrays are rebuilt one element longer, copying the existing entries in
                // order so that indices already stored on bars stay valid.
                for (Int32 k = 0; k < index; k++)
                {
                    newBars[k] = dbBars[k];
                    newRecords[k] = parameters.Records[k];
                }

                // The record stores both the matching keys and the original Revit bar and hook
                // type objects, which ExportBarsNamed later casts back to pick family types.
                newRecords[index].Diameter = diameter;
                newRecords[index].BendDiameter = bendDiameter;
                newRecords[index].HookBendDiameter = hookBendDiameter;
                newRecords[index].Steel = steel;
                newRecords[index].StartHookType = startHookType;
                newRecords[index].EndHookType = endHookType;
                newRecords[index].BarType = barType;
                newRecords[index].StartHookAngle = startAngle;
                newRecords[index].EndHookAngle = endAngle;

                // The start hook type sets the hook lengths when it exists; otherwise the end hook
                // type is used, and it may be null as well.
                if (startHookType != null)
                {
                    ApplyBarProperties(ref newBars[index], steel, style, barType, startHookType);
                }
                else
                {
                    ApplyBarProperties(ref newBars[index], steel, style, barType, endHookType);
                }

                // The grown arrays reach the caller only through the ref parameters, so callers
                // must pass the same arrays on to later calls.
                dbBars = newBars;
                parameters.Records = newRecords;
                parameters.RecordCount = newRecords.Length;
            }

            return index;
        }

        /// <summary>
        /// Works like FindOrAddBar but takes the bar shape, material and hook items from the
        /// detailing model. It picks the bar or stirrup bend diameter from isStirrup, and fills the
        /// new dbBars entry from the matching rebar family.
        /// </summary>
        private Int32 FindOrAddRecord(ref BarLists.SteelParameters parameters,
                                ref Rcad.Common.RCAD_DB_Bar[] dbBars,
                                Boolean isStirrup,
                                BarItem barItem,
                                MaterialItem material,
                                HookItem startHook,
                                HookItem endHook)
        {
            // The diameter comes from the bar item, while every bend diameter comes from the
            // material.
            Double diameter = barItem.GetDiameter();

            Double bendDiameter = 0;
            // Stirrups use the material's stirrup bend diameter, so a bar and a stirrup of the
            // same size will match different records if the two bend diameters differ.
            if (!isStirrup)
            {
                bendDiameter = material.GetBarBendDiameter();
            }
            else
            {
                bendDiameter = material.GetStirrupBendDiameter();
            }
            Double hookBendDiameter = material.GetHookBendDiameter();

            // A missing hook counts as a 0° angle, so two bars with no start hook match each other
            // on that field.
            Int32 startAngle = 0;
            if (startHook != null)
            {
                startAngle = (Int32)Math.Round(startHook.GetAngle() * 180 / Math.PI);
            }

            Int32 endAngle = 0;
            if (endHook != null)
            {
                endAngle = (Int32)Math.Round(endHook.GetAngle() * 180 / Math.PI);
            }

            Int32 index = -1;

            // The match test is the same as in FindOrAddBar, except that the steel name is the
            // material grade name.
            if (parameters.Records != null)
            {
                for (Int32 k = 0; k < parameters.Records.Length; k++)
                {
                    if (Math.Abs(parameters.Records[k].Diameter - diameter) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].BendDiameter - bendDiameter) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].HookBendDiameter - hookBendDiameter) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].StartHookAngle - startAngle) < AngleTolerance &&
                        Math.Abs(parameters.Records[k].EndHookAngle - endAngle) < AngleTolerance &&
                        parameters.Records[k].Steel == material.GetGrade().GetName())
                    {
                        return k;
                    }

                }
            }

            if (index == -1)
            {
                // As in FindOrAddBar, the new index is the current length of dbBars, and both
                // arrays are grown by one while keeping existing indices.
                index = dbBars != null ? dbBars.Length : 0;

                Rcad.Common.RCAD_DB_Bar[] newBars = new Rcad.Common.RCAD_DB_Bar[index + 1];
                BarNormResult[] newRecords = new BarNormResult[index + 1];

                for (Int32 k = 0; k < index; k++)
                {
                    newBars[k] = dbBars[k];
                    newRecords[k] = parameters.Records[k];
                }

                // Hook and bar item objects are stored in the record's type fields, the same
                // fields FindOrAddBar fills with Revit type objects.
                newRecords[index].Diameter = diameter;
                newRecords[index].BendDiameter = bendDiameter;
                newRecords[index].HookBendDiameter = hookBendDiameter;
                newRecords[index].Steel = material.GetGrade().GetName();
                newRecords[index].StartHookType = startHook;
                newRecords[index].EndHookType = endHook;
                newRecords[index].BarType = barItem;
                newRecords[index].StartHookAngle = startAngle;
                newRecords[index].EndHookAngle = endAngle;

                // Hook family names are only set for the hooks that exist, so a bar without an end
                // hook leaves EndHookFamily unset.
                if (startHook != null)
                {
                    newRecords[index].StartHookFamily = BarLookup.GetHookFamilyName(startHook.GetAngle(), barItem.GetSizeName(),
                                                             material.GetGrade().GetName(), isStirrup);
                }
                if (endHook != null)
                {
                    newRecords[index].EndHookFamily = BarLookup.GetHookFamilyName(endHook.GetAngle(), barItem.GetSizeName(),
                                                              material.GetGrade().GetName(), isStirrup);
                }

                // The new dbBars entry takes its values from the rebar family for this size and
                // steel; if no family is found the entry keeps its default values.
                ApplyFamilyProperties(ref newBars[index], barItem, material);

                dbBars = newBars;
                parameters.Records = newRecords;
            }

            return index;
        }

        /// <summary>
        /// Fills a dbBars entry from a Revit bar type and one hook type, passing each length
        /// through GetUserCoefficient with a named coefficient.
        /// </summary>
        private void ApplyBarProperties(ref Rcad.Common.RCAD_DB_Bar dbBar, String steel,
                                Autodesk.Revit.DB.Structure.RebarStyle style,
                                Autodesk.Revit.DB.Structure.RebarBarType barType,
                                Autodesk.Revit.DB.Structure.RebarHookType hookType)
        {
            Double diameter = BarLookup.GetBarDiameter(barType);
            // Nothing is written when the bar type reports a zero diameter, and the entry keeps
            // whatever values it already had.
            if (diameter != 0D)
            {
                NamedItem barMaterial = ((SourceAdapters.IOperationGuard)BarLookup).GetBarMaterial(barType);
                dbBar.Diameter = GetUserCoefficient(diameter, "UC_SectionDiam");
                dbBar.BarBendFormerDiam = GetUserCoefficient(BarLookup.GetBendDiameter(barType, style), "UC_Coeff");
                // Stirrups get the same bend former diameter as straight bars here.
                dbBar.StirrupBendFormerDiam = dbBar.BarBendFormerDiam;
                // The hook bend former diameter is also computed from the bar's bend diameter,
                // matching the hookBendDiameter = bendDiameter rule in FindOrAddBar.
                dbBar.HookBendFormerDiam = GetUserCoefficient(BarLookup.GetBendDiameter(barType, style), "UC_Coeff");
                dbBar.Steel = steel;

                // Cross-section area of a round bar, e.g. a diameter of 0.02 gives π·0.0004/4 ≈
                // 0.000314.
                Double area = Math.PI * diameter * diameter / 4;

                // A bar type with no material gives a mass of 0.
                dbBar.Mass = barMaterial != null ? barMaterial.GetDensity() : 0;
                // Mass per unit length is density times the cross-section area, passed through the
                // force-per-length coefficient.
                dbBar.Mass = GetUserCoefficient(dbBar.Mass * area, "UC_ForceDistLen");
                // All three hook lengths are computed from the same hook type and the unconverted
                // diameter.
                dbBar.BarHookLen90 = GetHook90Or270Length(barType, hookType, diameter);
                dbBar.BarHookLen180 = GetHook180Length(barType, hookType, diameter);
                dbBar.BarHookLen135 = GetHook45Or135Length(barType, hookType, diameter);
            }
        }

        /// <summary>
        /// Fills a dbBars entry from the rebar bar type family found for the material grade and bar
        /// size in the rebar database.
        /// </summary>
        private void ApplyFamilyProperties(ref Rcad.Common.RCAD_DB_Bar dbBar, BarItem barItem, MaterialItem material)
        {
            // The converter opens the database read-only and is closed at the end of the method.
            REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
            converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.ReadOnly;
            // The description names the database, its directory, the steel grade and the bar size
            // that select the family.
            REX.ContentGenerator.Families.REXRebarBarTypeDescription description = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(((ProgramSources.ProgramSource)BarLookup).GetRebarDatabase());
            description.Directory = ((SourceAdapters.IOperationGuard)BarLookup).GetDatabaseDirectory();
            description.Steel = material.GetGrade().GetName();
            description.BarSize = barItem.GetSizeName();

            // The family is requested as a generic-model detail element made of rebar.
            REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily(description, REX.ContentGenerator.Families.EElementType.Detail,
                                                                          REX.ContentGenerator.Families.EMaterial.Rebar,
                                                                          REX.ContentGenerator.Families.ECategoryType.GenericModel);
            // When no family is found, dbBar keeps the values it had on entry.
            if (family != null)
            {
                REX.ContentGenerator.Families.REXFamilyType_RebarBarType barTypeFamily = family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;

                // Diameters and the three hook lengths pass through the section-diameter
                // coefficient, and the bend diameters through the general coefficient.
                dbBar.Diameter = GetUserCoefficient(barTypeFamily.Parameters.BarDiameter, "UC_SectionDiam");
                dbBar.Steel = description.Steel;
                dbBar.BarBendFormerDiam = GetUserCoefficient(barTypeFamily.Parameters.StandardBendDiamBar, "UC_Coeff");
                dbBar.StirrupBendFormerDiam = GetUserCoefficient(barTypeFamily.Parameters.StirrupBendDiamBar, "UC_Coeff");
                dbBar.HookBendFormerDiam = GetUserCoefficient(barTypeFamily.Parameters.StandardBendDiamHook, "UC_Coeff");
                dbBar.BarHookLen90 = GetUserCoefficient(barTypeFamily.Parameters.BarHook.Angle90, "UC_SectionDiam");
                dbBar.BarHookLen135 = GetUserCoefficient(barTypeFamily.Parameters.BarHook.Angle135, "UC_SectionDiam");
                dbBar.BarHookLen180 = GetUserCoefficient(barTypeFamily.Parameters.BarHook.Angle180, "UC_SectionDiam");
            }
            // The description reference is dropped before the converter is closed.
            description = null;
            converter.Close();
        }

        /// <summary>
        /// Exports using the template name supplied by BarLookup.
        /// </summary>
        private Boolean ExportBars(ExportModels.ReinforcementObject reinforcement, BarLists.SteelParameters parameters)
        {
            return ExportBarsNamed(reinforcement, parameters, BarLookup.GetTemplateName());
        }

        /// <summary>
        /// Builds rebar families for every group of bars in the reinforcement object, in this
        /// order: stirrups, links, bottom, top, side and support layers, loose bars, then inner and
        /// outer contours. Each result is added to a separate list in the beam's load-case data. It
        /// returns true once the builder has finished.
        /// </summary>
        private Boolean ExportBarsNamed(ExportModels.ReinforcementObject reinforcement, BarLists.SteelParameters parameters, string templateName)
        {
            // ThisExtension must be a BeamReinforcementExtension, since the cast is not checked.
            BeamReinforcement.BeamReinforcementExtension extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesign.BeamDesignData beamData = extension.GetBeamData();
            // One builder is used for the whole export, and Finish is called on it once at the
            // end.
            RebarFamilyBuilder builder = new RebarFamilyBuilder(templateName, ((SourceAdapters.IOperationGuard)BarLookup).GetDatabaseDirectory());

            REX.ContentGenerator.Families.REXFamilyType_RebarBarType barFamily = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook startHookFamily = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook endHookFamily = null;
            Autodesk.Revit.DB.Structure.RebarBarType barType = null;
            Autodesk.Revit.DB.Structure.RebarHookType startHookType = null;
            Autodesk.Revit.DB.Structure.RebarHookType endHookType = null;

            if (reinforcement.Stirrups != null)
            {
                String previousStirrupName = "";
                for (Int32 k = 0; k < reinforcement.StirrupCount; k++)
                {
                    DetailInfo stirrup = new DetailInfo(reinforcement.Stirrups[k]);
                    RebarPlacement placement = stirrup.GetPlacement();
                    // Family types are resolved only from the first stirrup's record and reused
                    // for every later stirrup, so all stirrups are built with the first one's bar
                    // and hook families.
                    if (k == 0)
                    {
                        barType = parameters.Records[placement.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                        startHookType = parameters.Records[placement.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                        endHookType = parameters.Records[placement.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                        BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                    }

                    // Hooks are applied to the stirrup before it is built, using the families
                    // resolved above.
                    builder.ApplyStirrupHooks(stirrup, startHookFamily, endHookFamily);
                    // The last argument is false only when the beam's layout kind is
                    // DesignMode.Default2.
                    builder.BuildStirrup(stirrup, barFamily, startHookFamily, endHookFamily, previousStirrupName, !(extension.GetBeamData().Concrete.LayoutKind == DesignMode.Default2));
                    // Each built stirrup goes into the records list, while links go into the
                    // extra-records list below.
                    beamData.LoadCases.GetRecords().Add(stirrup);
                    // Each item is built with the identifier of the one before it, so the order
                    // within a group matters; the first item gets an empty name.
                    previousStirrupName = stirrup.Identifier;
                }
            }
            if (reinforcement.Links != null)
            {
                String previousLinkName = "";
                for (Int32 k = 0; k < reinforcement.LinkCount; k++)
                {
                    DetailInfo link = new DetailInfo(reinforcement.Links[k]);
                    RebarPlacement placement = link.GetPlacement();
                    if (k == 0)
                    {
                        barType = parameters.Records[placement.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                        startHookType = parameters.Records[placement.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                        endHookType = parameters.Records[placement.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                        BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                    }

                    builder.ApplyStirrupHooks(link, startHookFamily, endHookFamily);
                    builder.BuildLink(link, barFamily, startHookFamily, endHookFamily, previousLinkName);
                    beamData.LoadCases.GetExtraRecords().Add(link);
                    previousLinkName = link.Identifier;
                }
            }

            // Bottom layers are a jagged array. The layer count comes from its first dimension,
            // and every layer is read for BottomBarCount bars.
            if (reinforcement.BottomLayers != null)
            {
                // Within each layer the family types are resolved again from that layer's first
                // bar, and the previous-bar name restarts empty.
                for (Int32 layerCount = reinforcement.BottomLayers.GetLength(0), layer = 0; layer < layerCount; layer++)
                {
                    List<CurvedRebarShape> layerBars = new List<CurvedRebarShape>();
                    String previousBarName = "";
                    for (Int32 k = 0; k < reinforcement.BottomBarCount; k++)
                    {
                        CurvedRebarShape shape = new CurvedRebarShape(reinforcement.BottomLayers[layer][k]);
                        BarHookData barData = shape.GetBarData();
                        if (k == 0)
                        {
                            barType = parameters.Records[barData.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            startHookType = parameters.Records[barData.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            endHookType = parameters.Records[barData.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                        }

                        builder.ApplyBarHooks(shape, startHookFamily, endHookFamily);
                        builder.BuildBar(shape, barFamily, startHookFamily, endHookFamily, previousBarName);
                        layerBars.Add(shape);
                        previousBarName = shape.Identifier;
                    }
                    // Each bottom layer is added as one list to the groups collection, so one list
                    // entry corresponds to one layer.
                    beamData.LoadCases.GetGroups().Add(layerBars);
                }
            }

            // Top layers follow the same steps as bottom layers, using TopBarCount and the
            // secondary-groups list.
            if (reinforcement.TopLayers != null)
            {
                for (Int32 layerCount = reinforcement.TopLayers.GetLength(0), layer = 0; layer < layerCount; layer++)
                {
                    List<CurvedRebarShape> layerBars = new List<CurvedRebarShape>();
                    String previousBarName = "";
                    for (Int32 k = 0; k < reinforcement.TopBarCount; k++)
                    {
                        CurvedRebarShape shape = new CurvedRebarShape(reinforcement.TopLayers[layer][k]);
                        BarHookData barData = shape.GetBarData();
                        if (k == 0)
                        {
                            barType = parameters.Records[barData.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            startHookType = parameters.Records[barData.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            endHookType = parameters.Records[barData.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                        }

                        builder.ApplyBarHooks(shape, startHookFamily, endHookFamily);
                        builder.BuildBar(shape, barFamily, startHookFamily, endHookFamily, previousBarName);
                        layerBars.Add(shape);
                        previousBarName = shape.Identifier;
                    }
                    beamData.LoadCases.GetSecondaryGroups().Add(layerBars);
                }
            }
            // Side layers take their bar count per layer from SideBarCounts, which also sets how
            // many layers are read.
            if (reinforcement.SideLayers != null)
            {
                for (Int32 layer = 0; layer < reinforcement.SideBarCounts.Length; layer++)
                {
                    List<CurvedRebarShape> layerBars = new List<CurvedRebarShape>();
                    String previousBarName = "";
                    for (Int32 k = 0; k < reinforcement.SideBarCounts[layer]; k++)
                    {
                        CurvedRebarShape shape = new CurvedRebarShape(reinforcement.SideLayers[layer][k]);
                        BarHookData barData = shape.GetBarData();
                        if (k == 0)
                        {
                            barType = parameters.Records[barData.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            startHookType = parameters.Records[barData.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            endHookType = parameters.Records[barData.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                        }
                        builder.ApplyBarHooks(shape, startHookFamily, endHookFamily);
                        builder.BuildBar(shape, barFamily, startHookFamily, endHookFamily, previousBarName);
                        layerBars.Add(shape);
                        previousBarName = shape.Identifier;
                    }
                    beamData.LoadCases.GetRows().Add(layerBars);
                }
            }

            // Support layers use SupportBarCounts the same way and are added to the columns list.
            if (reinforcement.SupportLayers != null)
            {
                for (Int32 layer = 0; layer < reinforcement.SupportBarCounts.Length; layer++)
                {
                    List<CurvedRebarShape> layerBars = new List<CurvedRebarShape>();
                    String previousBarName = "";
                    for (Int32 k = 0; k < reinforcement.SupportBarCounts[layer]; k++)
                    {
                        CurvedRebarShape shape = new CurvedRebarShape(reinforcement.SupportLayers[layer][k]);
                        BarHookData barData = shape.GetBarData();
                        if (k == 0)
                        {
                            barType = parameters.Records[barData.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            startHookType = parameters.Records[barData.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            endHookType = parameters.Records[barData.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                            BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                        }
                        builder.ApplyBarHooks(shape, startHookFamily, endHookFamily);
                        builder.BuildBar(shape, barFamily, startHookFamily, endHookFamily, previousBarName);
                        layerBars.Add(shape);
                        previousBarName = shape.Identifier;
                    }
                    beamData.LoadCases.GetColumns().Add(layerBars);
                }
            }

            // Loose bars form a single chain. Family types come from the first loose bar, and each
            // shape is added singly rather than inside a layer list.
            if (reinforcement.LooseBars != null)
            {
                String previousLooseName = "";
                for (Int32 k = 0; k < reinforcement.LooseBarCount; k++)
                {
                    CurvedRebarShape shape = new CurvedRebarShape(reinforcement.LooseBars[k]);
                    BarHookData barData = shape.GetBarData();
                    if (k == 0)
                    {
                        barType = parameters.Records[barData.RecordIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                        startHookType = parameters.Records[barData.RecordIndex].StartHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                        endHookType = parameters.Records[barData.RecordIndex].EndHookType as Autodesk.Revit.DB.Structure.RebarHookType;
                        BarLookup.GetFamilyTypes(barType, startHookType, endHookType, out barFamily, out startHookFamily, out endHookFamily);
                    }
                    builder.ApplyBarHooks(shape, startHookFamily, endHookFamily);
                    builder.BuildBar(shape, barFamily, startHookFamily, endHookFamily, previousLooseName);
                    beamData.LoadCases.GetSingles().Add(shape);
                    previousLooseName = shape.Identifier;
                }
            }

            // Contours are copied without any family building. A null contour is skipped entirely.
            if (reinforcement.Contours != null)
            {
                for (Int32 contour = 0; contour < reinforcement.Contours.Length; contour++)
                {
                    if (reinforcement.Contours[contour] != null)
                    {
                        List<ExportItems.ContourSegments> segments = new List<ExportItems.ContourSegments>();
                        for (Int32 segment = 0; segment < reinforcement.Contours[contour].Length; segment++)
                        {
                            ExportItems.ContourSegments segmentItem = null;
                            // A null segment still adds a null entry to the list, so the positions
                            // of the other segments are kept.
                            if (reinforcement.Contours[contour][segment] != null)
                            {
                                segmentItem = new ExportItems.ContourSegments(reinforcement.Contours[contour][segment]);
                            }
                            segments.Add(segmentItem);
                        }
                        beamData.LoadCases.GetGrids().Add(segments);
                    }
                }
            }

            // Outer contours are handled the same way and go to the extra-grids list.
            if (reinforcement.OuterContours != null)
            {
                for (Int32 contour = 0; contour < reinforcement.OuterContours.Length; contour++)
                {
                    if (reinforcement.OuterContours[contour] != null)
                    {
                        List<ExportItems.ContourSegments> outerSegments = new List<ExportItems.ContourSegments>();
                        for (Int32 segment = 0; segment < reinforcement.OuterContours[contour].Length; segment++)
                        {
                            ExportItems.ContourSegments segmentItem = null;
                            if (reinforcement.OuterContours[contour][segment] != null)
                            {
                                segmentItem = new ExportItems.ContourSegments(reinforcement.OuterContours[contour][segment]);
                            }
                            outerSegments.Add(segmentItem);
                        }
                        beamData.LoadCases.GetExtraGrids().Add(outerSegments);
                    }
                }
            }
            // Finish runs after every group has been built and added.
            builder.Finish();
            return true;
        }
    }
}
