/*
 * Builds the Revit rebar bar type IDs used for the beam's stirrups, and copies chosen bar sizes
 * and steels into the beam's design data. CollectBarTypeIds2 returns IDs in a fixed order: first
 * main record, first extra record, anchorage nodes, then matching transverse rebars. It fills a
 * description list in step with the IDs. UpdateRebarFamilyTypes walks the beam's bar groups in a
 * fixed order. It takes one size/steel pair per group from the parallel input lists by a running
 * index, and fills defaults where a group is empty. ApplyBarTypeParameters does the per-bar lookup
 * through one shared REXFamilyConverter and one shared description object. The converter is closed
 * only after every group has been handled.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;

using REX.DReinfBeam;
using Strings = REX.DReinfBeam.Resources.Strings;

using BeamDesign;
using BeamReinforcement;
using BarItems;
using CurvedShapes;
using HookModels;
using RebarHooks;
using RebarMaterials;


namespace BeamDetailing
{
    using PlacementModels;
    internal partial class RebarBeamExtension : REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Loads default types and returns type IDs
        /// </summary>
        /// <returns>List of Type IDs</returns>
        private List<int> CollectBarTypeIds2(List<String> descriptions)
        {
            // Each ID added below is matched by one entry added to descriptions at the same
            // moment, so the two lists stay in step. A type that cannot be found adds to neither
            // list.
            List<int> typeIds = new List<int>();

            BeamDesignData beamData = (ThisExtension as BeamReinforcementExtension).GetBeamData();


            // A null argument is replaced by a local list that the caller cannot see. A list
            // passed in is emptied first, so it ends up holding only this call's descriptions.
            if (descriptions == null)
            {
                descriptions = new List<string>();
            }
            else
            {
                descriptions.Clear();
            }

            // Only the first main record is used, however many records exist. It contributes at
            // most one ID.
            if (beamData.LoadCases.GetRecords().Count > 0)
            {
                RebarPlacement topParam = beamData.LoadCases.GetRecords()[0].GetRBSGeneratorParam();
                Autodesk.Revit.DB.Structure.RebarBarType topBarType = null;

                // When locked, the type is looked up by composed name, first as
                // prefix-steel-size and then through the prefixed builder. When not locked, it
                // is resolved from steel and diameter directly.
                if (beamData.GetLocked())
                {
                    // With a prefix "P", steel "S" and resolved size "D", the first name looked up
                    // is "P-S-D".
                    string topSteelGrade = ResolveBarSize(topParam.BarDiameter, topParam.Steel);
                    string topTypeName = REXGeomUtilityBase.ConnectString(((ProgramSources.ProgramSource)BarLookup).GetPrefix(), "-", topParam.Steel, "-", topSteelGrade);

                    topBarType = GetBarTypeByName(topTypeName);

                    if (topBarType == null)
                    {
                        topTypeName = BuildPrefixedBarTypeName(topSteelGrade, topParam.Steel);
                        topBarType = GetBarTypeByName(topTypeName);
                    }

                }
                else
                {
                    topBarType = GetBarTypeByDiameter(topParam.BarDiameter, topParam.Steel);
                }

                // If no matching type exists, this record adds nothing to either list.
                if (topBarType != null)
                {
                    int topTypeId = topBarType.Id.IntegerValue;
                    typeIds.Add(topTypeId);
                    descriptions.Add(Strings.Texts.RebarDescMainStirrups());
                }
            }
            // The same locked/unlocked lookup as above, applied to the first extra record only. A
            // match is labelled with the anti-shrink description.
            if (beamData.LoadCases.GetExtraRecords().Count > 0)
            {
                RebarPlacement bottomParam = beamData.LoadCases.GetExtraRecords()[0].GetRBSGeneratorParam();
                Autodesk.Revit.DB.Structure.RebarBarType bottomBarType = null;

                if (beamData.GetLocked())
                {
                    string bottomSteelGrade = ResolveBarSize(bottomParam.BarDiameter, bottomParam.Steel);
                    string bottomTypeName = REXGeomUtilityBase.ConnectString(((ProgramSources.ProgramSource)BarLookup).GetPrefix(), "-", bottomParam.Steel, "-", bottomSteelGrade);

                    bottomBarType = GetBarTypeByName(bottomTypeName);

                    if (bottomBarType == null)
                    {
                        bottomTypeName = BuildPrefixedBarTypeName(bottomSteelGrade, bottomParam.Steel);
                        bottomBarType = GetBarTypeByName(bottomTypeName);
                    }

                }
                else
                {
                    bottomBarType = GetBarTypeByDiameter(bottomParam.BarDiameter, bottomParam.Steel);
                }

                if (bottomBarType != null)
                {
                    int bottomTypeId = bottomBarType.Id.IntegerValue;
                    typeIds.Add(bottomTypeId);


                    descriptions.Add(Strings.Texts.RebarDescAntiShrinkStirrups());

                }
            }
            // Anchorage nodes are read only when the source program is not RST. Every node that
            // resolves adds its own ID, so the same ID can appear several times.
            if ((beamData.SourceProgram != eSourceProgram.RST))
            {
                if (beamData.Anchorage.GetNodes().Count > 0)
                {
                    for (int i = 0; i < beamData.Anchorage.GetNodes().Count; i++)
                    {
                        RebarPlacement stirrupParam = beamData.Anchorage.GetNodes()[i].GetRBSGeneratorParam();
                        Autodesk.Revit.DB.Structure.RebarBarType stirrupBarType = null;

                        if (beamData.GetLocked())
                        {
                            string stirrupSteelGrade = ResolveBarSize(stirrupParam.BarDiameter, stirrupParam.Steel);
                            // Nodes try the suffixed form first, size-steel-prefixTail. If that is
                            // missing, they fall back to the prefixed form, prefix-steel-size.
                            string stirrupTypeName = BuildSuffixedBarTypeName(stirrupSteelGrade, stirrupParam.Steel);

                            stirrupBarType = GetBarTypeByName(stirrupTypeName);

                            if (stirrupBarType == null)
                            {
                                stirrupTypeName = BuildPrefixedBarTypeName(stirrupSteelGrade, stirrupParam.Steel);
                                stirrupBarType = GetBarTypeByName(stirrupTypeName);
                            }

                        }
                        else
                        {
                            stirrupBarType = GetBarTypeByDiameter(stirrupParam.BarDiameter, stirrupParam.Steel);
                        }

                        if (stirrupBarType != null)
                        {
                            int stirrupTypeId = stirrupBarType.Id.IntegerValue;
                            typeIds.Add(stirrupTypeId);
                            descriptions.Add(Strings.Texts.RebarDescArbitStir());

                        }
                    }
                }
            }

            // Existing transverse rebars whose contour normal lines up with the section direction
            // are added with their own type IDs. These may repeat IDs already in the list.
            if (transverseRebars.Count > 0)
            {
                REXElement sectionXY = BarCollection.GetHostElement();
                TransformDbl sectionTransform = new TransformDbl(sectionXY.rvtTransform.GetTransformDbl());
                TransformDbl rotatedTransform = new TransformDbl(sectionTransform);
                // The axes are cycled so that the new X is the old Y, the new Y is the old Z and
                // the new Z is the old X. As a result, rotatedTransform.BasisZ equals the
                // section's BasisX.
                sectionTransform.BasisY.CopyTo(rotatedTransform.BasisX, 0);
                sectionTransform.BasisZ.CopyTo(rotatedTransform.BasisY, 0);
                sectionTransform.BasisX.CopyTo(rotatedTransform.BasisZ, 0);
                // The origin X drops by half of GeomSupp[0] and rises by the section face origin
                // X. For example, GeomSupp[0] = 0.4 and face X = 1.0 give a net shift of +0.8.
                rotatedTransform.Origin[0] -= 0.5 * (ThisExtension as BeamReinforcementExtension).GetBeamData().SpanGeometry.GeomSupp[0] - BarCollection.GetSection(REXSectionTypeCut.sectA).transformFace.Origin.X;


                // The preloader's converter is reused when one is available. Otherwise a new
                // RVTFamilyConverter is made from CommandData.
                RVTFamilyConverter familyConverter = BarLookup.GetPreloaderAdapter();

                if (familyConverter == null)
                {
                    familyConverter = new RVTFamilyConverter(CommandData, true);
                }

                // Absolute components are used so that a direction and its reverse compare equal.
                // For example, (0,-1,0) and (0,1,0) both become (0,1,0).
                double[] sectionDirection = new double[3] { Math.Abs(rotatedTransform.BasisZ[0]), Math.Abs(rotatedTransform.BasisZ[1]), Math.Abs(rotatedTransform.BasisZ[2]) };

                foreach (Autodesk.Revit.DB.Structure.Rebar rebar in transverseRebars)
                {

                    REXxyz contourNormal, contourPoint;
                    double contourLength;
                    int contourCount;


                    // Only the contour normal is used below. The length, count and point outputs
                    // are read but not used for the match.
                    familyConverter.GetRebarContour(rebar, out contourNormal, out contourLength, out contourCount, out contourPoint);
                    double[] rebarDirection = new double[3] { Math.Abs(contourNormal.x), Math.Abs(contourNormal.y), Math.Abs(contourNormal.z) };

                    // Both vectors are normalised and their difference must be shorter than 0.01.
                    // For example, (0,1,0) against (0,0.99,0.14) differs by about 0.14, so that
                    // rebar is not matched.
                    if (REXGeomUtilityBase.GetLength(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.UnitVector(rebarDirection), REXGeomUtilityBase.UnitVector(sectionDirection))) < 0.01)
                    {
                        // The ID comes from the rebar element's own type, not from a name or
                        // diameter lookup.
                        int rebarTypeId = ((Element)rebar).GetTypeId().IntegerValue;
                        typeIds.Add(rebarTypeId);
                        descriptions.Add(Strings.Texts.RebarDescArbitStir());
                    }
                }
            }

            // An empty list is returned when no record, node or rebar produced a type.
            return typeIds;
        }

        private string BuildSuffixedBarTypeName(string steelGrade, string barDiameter)
        {
            // Only the prefix's text after its first four characters is kept. For example,
            // "ABCDEF" becomes "EF", while a prefix of four characters or fewer is used whole.
            string prefix = ((ProgramSources.ProgramSource)BarLookup).GetPrefix();
            if (prefix.Length > 4)
            {
                prefix = prefix.Substring(4);
            }

            // The joined name has the form steelGrade-barDiameter-prefixTail, in the argument
            // order given by callers.
            return REXGeomUtilityBase.ConnectString(steelGrade, "-", barDiameter, "-", prefix);
        }

        private string BuildPrefixedBarTypeName(string steelGrade, string barDiameter)
        {
            string prefix = ((ProgramSources.ProgramSource)BarLookup).GetPrefix();


            // The full, untruncated prefix leads the name: prefix-barDiameter-steelGrade.
            return REXGeomUtilityBase.ConnectString(prefix, "-", barDiameter, "-", steelGrade);
        }

        private bool UpdateRebarFamilyTypes(string barSize, List<string> barSizes, List<string> barSteels, List<string> stirrupSizes, List<string> stirrupSteels, bool updateBars, bool skipMainBars)
        {
            // One converter with direct database access serves every lookup in this method and is
            // closed at the end.
            REXFamilyConverter converter = new REXFamilyConverter();
            converter.Settings.DatabaseAccess = EDBAccess.OnlyDirectAccess;

            // A single description object is shared by every lookup. ApplyBarTypeParameters
            // overwrites its Steel and BarSize on each call, so it holds the last values used.
            REXRebarBarTypeDescription description = new REXRebarBarTypeDescription(barSize);
            description.Directory = ((SourceAdapters.IOperationGuard)BarLookup).GetRebarPlugIn();

            BeamDesignData.DataStore loadCases = (ThisExtension as BeamReinforcementExtension).GetBeamData().LoadCases;
            BeamDesignData.AnchorageData anchorage = (ThisExtension as BeamReinforcementExtension).GetBeamData().Anchorage;

            string size = "";
            string steel = "";
            int index = 0;

            // The first bar item, that bar's first material and the first hook item are the
            // fallbacks for any main-bar group with no entry or no data.
            BarItem defaultBar = BarLookup.GetBarItems()[0];
            MaterialItem defaultMaterial = BarLookup.GetBarItems()[0].GetMaterial(0);
            HookItem defaultHook = BarLookup.GetHookItems()[0];

            // When skipMainBars is set, the main-bar groups are not changed. The index still
            // advances for each non-empty group, so later list entries line up with the same
            // slots.
            if (!skipMainBars)
            {
                BeamDesignData.SectionData section = (ThisExtension as BeamReinforcementExtension).GetBeamData().Shear;

                // Secondary groups take list slot 0. If the group list is empty or either input
                // list is too short, the defaults are written and the index does not advance.
                if (loadCases.GetSecondaryGroups().Count > 0 && barSizes.Count > index && barSteels.Count > index)
                {
                    size = barSizes[index];
                    steel = barSteels[index];

                    // When updateBars is false, the bars keep their current data. The section
                    // descriptors below are still set from the list values.
                    if (updateBars)
                    {
                        for (int group = 0; group < loadCases.GetSecondaryGroups().Count; group++)
                        {
                            for (int item = 0; item < loadCases.GetSecondaryGroups()[group].Count; item++)
                            {
                                BarHookData barData = loadCases.GetSecondaryGroups()[group][item].GetBarInfo();
                                // A bar is written back only when a matching family type was
                                // found. An unknown size/steel pair leaves that bar as it was.
                                if (ApplyBarTypeParameters(converter, description, ref barData, size, steel))
                                {
                                    loadCases.GetSecondaryGroups()[group][item].SetBarInfo(barData);
                                }
                            }
                        }
                    }

                    // The first item of the first group supplies the hook Angle used for the
                    // section's name and hook item.
                    section.TopBarSize = steel;
                    section.Material = size;
                    section.Name = loadCases.GetSecondaryGroups()[0][0].GetBarInfo().Angle.ToString();
                    section.TopBarItem = GetRebarShapeByDir(size, steel, out section.TopBarInfo);
                    section.TopSection = SetStayPadType(loadCases.GetSecondaryGroups()[0][0].GetBarInfo().Angle);
                    // The index advances once per group kind, not once per bar.
                    index++;
                }
                else
                {
                    // Defaults fill the section's top fields so it never keeps values from an
                    // earlier run.
                    section.TopBarItem = defaultBar;
                    section.TopBarInfo = defaultMaterial;
                    section.TopSection = defaultHook;
                    section.TopBarSize = defaultMaterial.GetGrade().GetName();
                    section.Material = defaultBar.GetName();
                    section.Name = defaultHook.GetName();
                }

                // Primary groups take the next slot: 1 if secondary groups used one, otherwise 0.
                if (loadCases.GetGroups().Count > 0 && barSizes.Count > index && barSteels.Count > index)
                {
                    size = barSizes[index];
                    steel = barSteels[index];

                    if (updateBars)
                    {
                        for (int group = 0; group < loadCases.GetGroups().Count; group++)
                        {
                            for (int item = 0; item < loadCases.GetGroups()[group].Count; item++)
                            {
                                BarHookData barData = loadCases.GetGroups()[group][item].GetBarInfo();
                                if (ApplyBarTypeParameters(converter, description, ref barData, size, steel))
                                {
                                    loadCases.GetGroups()[group][item].SetBarInfo(barData);
                                }
                            }
                        }
                    }

                    section.BottomBarSize = steel;
                    section.BottomMaterial = size;
                    section.Label = loadCases.GetGroups()[0][0].GetBarInfo().Angle.ToString();
                    section.BottomBarItem = GetRebarShapeByDir(size, steel, out section.BottomBarInfo);
                    section.StirrupSection = SetStayPadType(loadCases.GetGroups()[0][0].GetBarInfo().Angle);
                    index++;
                }
                else
                {
                    section.BottomBarItem = defaultBar;
                    section.BottomBarInfo = defaultMaterial;
                    section.StirrupSection = defaultHook;
                    section.BottomBarSize = defaultMaterial.GetGrade().GetName();
                    section.BottomMaterial = defaultBar.GetName();
                    section.Label = defaultHook.GetName();
                }
            }
            else
            {
                // These advances repeat the non-skip path's slot count, so the later groups read
                // the same list positions either way.
                if (loadCases.GetSecondaryGroups().Count > 0)
                {
                    index++;
                }
                if (loadCases.GetGroups().Count > 0)
                {
                    index++;
                }
            }

            BeamDesignData.SpanArrays spanData = (ThisExtension as BeamReinforcementExtension).GetBeamData().SpanData;
            // Each non-empty span in the column list takes its own slot in order. Empty spans
            // receive defaults and use no slot.
            if (loadCases.GetColumns().Count > 0 && barSizes.Count > index && barSteels.Count > index)
            {
                int spanIndex = 0;
                foreach (List<CurvedRebarShape> shapes in loadCases.GetColumns())
                {
                    if (!skipMainBars)
                    {
                        if (shapes.Count > 0)
                        {
                            size = barSizes[index];
                            steel = barSteels[index];

                            if (updateBars)
                            {
                                foreach (CurvedRebarShape shape in shapes)
                                {
                                    BarHookData barData = shape.GetBarInfo();
                                    if (ApplyBarTypeParameters(converter, description, ref barData, size, steel))
                                    {
                                        shape.SetBarInfo(barData);
                                    }
                                }
                            }

                            // The first shape of the span supplies the Angle. The span is
                            // described with false, which separates it from the auxiliary spans
                            // below.
                            spanData.SetBarDesDesignBarDescription(spanIndex, false, size, steel, shapes[0].GetBarInfo().Angle.ToString());
                            MaterialItem material = null;
                            BarItem barItem = GetRebarShapeByDir(size, steel, out material);
                            HookItem hookItem = SetStayPadType(shapes[0].GetBarInfo().Angle);
                            spanData.SetDesignGeometryReinfData(spanIndex, false, barItem, material, hookItem);
                            index++;
                        }
                        else
                        {
                            // An empty span is described with the default bar, material and hook,
                            // and the index is not advanced.
                            spanData.SetDesignGeometryReinfData(spanIndex, false, defaultBar, defaultMaterial, defaultHook);
                            spanData.SetBarDesDesignBarDescription(spanIndex, false, defaultBar.GetName(), defaultMaterial.GetGrade().GetName(), defaultHook.GetName());
                        }
                    }
                    else if (shapes.Count > 0)
                    {
                        // In skip mode, only non-empty spans move the index, matching the slots
                        // they would have used.
                        index++;
                    }
                    spanIndex++;
                }
            }

            BeamDesignData.SpanArrays auxSpanData = (ThisExtension as BeamReinforcementExtension).GetBeamData().AuxSpanData;
            // Rows are handled like columns, but they write to AuxSpanData with the flag set to
            // true.
            if (loadCases.GetRows().Count > 0 && barSizes.Count > index && barSteels.Count > index)
            {
                int spanIndex = 0;
                foreach (List<CurvedRebarShape> shapes in loadCases.GetRows())
                {
                    if (!skipMainBars)
                    {
                        if (shapes.Count > 0)
                        {
                            size = barSizes[index];
                            steel = barSteels[index];

                            if (updateBars)
                            {
                                foreach (CurvedRebarShape shape in shapes)
                                {
                                    BarHookData barData = shape.GetBarInfo();
                                    if (ApplyBarTypeParameters(converter, description, ref barData, size, steel))
                                    {
                                        shape.SetBarInfo(barData);
                                    }
                                }
                            }

                            auxSpanData.SetBarDesDesignBarDescription(spanIndex, true, size, steel, shapes[0].GetBarInfo().Angle.ToString());
                            MaterialItem material = null;
                            BarItem barItem = GetRebarShapeByDir(size, steel, out material);
                            HookItem hookItem = SetStayPadType(shapes[0].GetBarInfo().Angle);
                            auxSpanData.SetDesignGeometryReinfData(spanIndex, true, barItem, material, hookItem);
                            index++;
                        }
                        else
                        {
                            auxSpanData.SetDesignGeometryReinfData(spanIndex, true, defaultBar, defaultMaterial, defaultHook);
                            auxSpanData.SetBarDesDesignBarDescription(spanIndex, true, defaultBar.GetName(), defaultMaterial.GetGrade().GetName(), defaultHook.GetName());
                        }
                    }
                    else if (shapes.Count > 0)
                    {
                        index++;
                    }
                    spanIndex++;
                }
            }

            // Stirrup-related descriptors are kept on the beam's Concrete data, which serves as
            // stirrupData here.
            BeamDesignData.ConcreteMaterial stirrupData = (ThisExtension as BeamReinforcementExtension).GetBeamData().Concrete;
            if (!skipMainBars)
            {
                // Singles take one slot for all their bars and set the middle-bar descriptors.
                if (loadCases.GetSingles().Count > 0 && barSizes.Count > index && barSteels.Count > index)
                {
                    size = barSizes[index];
                    steel = barSteels[index];

                    if (updateBars)
                    {
                        for (int item = 0; item < loadCases.GetSingles().Count; item++)
                        {
                            BarHookData barData = loadCases.GetSingles()[item].GetBarInfo();
                            if (ApplyBarTypeParameters(converter, description, ref barData, size, steel))
                            {
                                loadCases.GetSingles()[item].SetBarInfo(barData);
                            }
                        }
                    }

                    stirrupData.MiddleBarSpec = steel;
                    stirrupData.MiddleBarKey = size;
                    stirrupData.MiddleBarSet = GetRebarShapeByDir(size, steel, out stirrupData.MiddleStirrups);
                    index++;
                }
                else
                {
                    stirrupData.MiddleBarSet = defaultBar;
                    stirrupData.MiddleStirrups = defaultMaterial;
                    stirrupData.MiddleBarSpec = defaultMaterial.GetGrade().GetName();
                    stirrupData.MiddleBarKey = defaultBar.GetName();
                }
            }
            else if (loadCases.GetSingles().Count > 0)
            {
                index++;
            }

            // Anchorage loads take one slot each, starting at index. For example, with index 3 and
            // two loads, they read slots 3 and 4. They are rewritten whether or not updateBars or
            // skipMainBars is set.
            if (anchorage.GetLoads().Count > 0 && barSizes.Count > index && barSteels.Count > index)
            {
                for (int item = 0; item < anchorage.GetLoads().Count; item++)
                {
                    BarHookData barData = anchorage.GetLoads()[item].GetBarInfo();
                    size = barSizes[index + item];
                    steel = barSteels[index + item];
                    if (ApplyBarTypeParameters(converter, description, ref barData, size, steel))
                    {
                        anchorage.GetLoads()[item].SetBarInfo(barData);
                    }
                }
                // The index moves past all load slots together. The bar lists end here, so this
                // value is no longer read.
                index += anchorage.GetLoads().Count;
            }

            // The stirrup lists are indexed separately from the bar lists, so counting starts
            // again from slot 0.
            index = 0;

            if (!skipMainBars)
            {
                // Main records take stirrup slot 0 and are updated through ApplyRebarBarType
                // rather than ApplyBarTypeParameters.
                if (loadCases.GetRecords().Count > 0 && stirrupSteels.Count > index && stirrupSizes.Count > index)
                {
                    size = stirrupSizes[index];
                    steel = stirrupSteels[index];

                    if (updateBars)
                    {
                        for (int item = 0; item < loadCases.GetRecords().Count; item++)
                        {
                            RebarPlacement placement = loadCases.GetRecords()[item].GetRBSGeneratorParam();
                            if (ApplyRebarBarType(converter, description, ref placement, size, steel))
                            {
                                loadCases.GetRecords()[item].SetRBSGeneratorParam(placement);
                            }
                        }
                    }

                    stirrupData.SpanBarSpec = steel;
                    stirrupData.SpanBarKey = size;
                    // The first record's start and end hooks give the top and bottom keys.
                    stirrupData.TopGroupKey = loadCases.GetRecords()[0].GetRBSGeneratorParam().HookStart.ToString();
                    stirrupData.BottomGroupKey = loadCases.GetRecords()[0].GetRBSGeneratorParam().HookEnd.ToString();
                    // A second record, when present, supplies the side keys. With only one record,
                    // the side keys copy the first record's keys.
                    if (loadCases.GetRecords().Count > 1)
                    {
                        stirrupData.SideGroupKey = loadCases.GetRecords()[1].GetRBSGeneratorParam().HookStart.ToString();
                        stirrupData.BottomSideKey = loadCases.GetRecords()[1].GetRBSGeneratorParam().HookEnd.ToString();
                    }
                    else
                    {
                        stirrupData.SideGroupKey = stirrupData.TopGroupKey;
                        stirrupData.BottomSideKey = stirrupData.BottomGroupKey;
                    }
                    stirrupData.SpanBarSet = GetRebarShapeByDir(size, steel, out stirrupData.SpanStirrups);
                    stirrupData.TopGroup = SetStayPadType(loadCases.GetRecords()[0].GetRBSGeneratorParam().HookStart);
                    stirrupData.SideGroup = SetStayPadType(loadCases.GetRecords()[0].GetRBSGeneratorParam().HookEnd);
                    if (loadCases.GetRecords().Count > 1)
                    {
                        stirrupData.BottomGroup = SetStayPadType(loadCases.GetRecords()[1].GetRBSGeneratorParam().HookStart);
                        stirrupData.BottomSideGroup = SetStayPadType(loadCases.GetRecords()[1].GetRBSGeneratorParam().HookEnd);
                    }
                    else
                    {
                        stirrupData.BottomGroup = stirrupData.TopGroup;
                        stirrupData.BottomSideGroup = stirrupData.SideGroup;
                    }
                    index++;
                }
                else
                {
                    stirrupData.SpanBarSet = defaultBar;
                    stirrupData.SpanStirrups = defaultMaterial;
                    // Stirrup hooks fall back to the third hook item, not the first one used for
                    // main bars. The list must therefore hold at least three hooks.
                    stirrupData.TopGroup = stirrupData.SideGroup = stirrupData.BottomGroup = stirrupData.BottomSideGroup = BarLookup.GetHookItems()[2];
                    stirrupData.SpanBarSpec = defaultMaterial.GetGrade().GetName();
                    stirrupData.SpanBarKey = defaultBar.GetName();
                    stirrupData.TopGroupKey = BarLookup.GetHookItems()[2].GetName();
                    stirrupData.BottomGroupKey = BarLookup.GetHookItems()[2].GetName();
                    if (loadCases.GetRecords().Count > 1)
                    {
                        stirrupData.SideGroupKey = BarLookup.GetHookItems()[2].GetName();
                        stirrupData.BottomSideKey = BarLookup.GetHookItems()[2].GetName();
                    }
                    else
                    {
                        stirrupData.SideGroupKey = stirrupData.TopGroupKey;
                        stirrupData.BottomSideKey = stirrupData.BottomGroupKey;
                    }
                }

                // Extra records take the next stirrup slot and set only the end-bar and
                // top-bar-group fields.
                if (loadCases.GetExtraRecords().Count > 0 && stirrupSteels.Count > index && stirrupSizes.Count > index)
                {
                    size = stirrupSizes[index];
                    steel = stirrupSteels[index];

                    if (updateBars)
                    {
                        for (int item = 0; item < loadCases.GetExtraRecords().Count; item++)
                        {
                            RebarPlacement placement = loadCases.GetExtraRecords()[item].GetRBSGeneratorParam();
                            if (ApplyRebarBarType(converter, description, ref placement, size, steel))
                            {
                                loadCases.GetExtraRecords()[item].SetRBSGeneratorParam(placement);
                            }
                        }
                    }

                    stirrupData.EndBarSpec = steel;
                    stirrupData.EndBarKey = size;
                    stirrupData.TopBarKey = loadCases.GetExtraRecords()[0].GetRBSGeneratorParam().HookStart.ToString();
                    stirrupData.EndBarSet = GetRebarShapeByDir(size, steel, out stirrupData.EndStirrups);
                    stirrupData.TopBarGroup = SetStayPadType(loadCases.GetExtraRecords()[0].GetRBSGeneratorParam().HookStart);
                    index++;
                }
                else
                {
                    stirrupData.EndBarSet = defaultBar;
                    stirrupData.EndStirrups = defaultMaterial;
                    stirrupData.TopBarGroup = BarLookup.GetHookItems()[2];
                    stirrupData.EndBarSpec = defaultMaterial.GetGrade().GetName();
                    stirrupData.EndBarKey = defaultBar.GetName();
                    stirrupData.TopBarKey = BarLookup.GetHookItems()[2].GetName();
                }
            }
            else
            {
                // In skip mode, records and extra records each reserve a slot when non-empty, so
                // anchorage nodes read the same positions as in the normal path.
                if (loadCases.GetRecords().Count > 0)
                {
                    index++;
                }
                if (loadCases.GetExtraRecords().Count > 0)
                {
                    index++;
                }
            }

            // Each anchorage node reads its own stirrup slot at index + item. As with loads, they
            // are updated whether or not updateBars or skipMainBars is set.
            if (anchorage.GetNodes().Count > 0 && stirrupSteels.Count > index && stirrupSizes.Count > index)
            {
                for (int item = 0; item < anchorage.GetNodes().Count; item++)
                {
                    RebarPlacement placement = anchorage.GetNodes()[item].GetRBSGeneratorParam();
                    size = stirrupSizes[index + item];
                    steel = stirrupSteels[index + item];
                    if (ApplyRebarBarType(converter, description, ref placement, size, steel))
                    {
                        anchorage.GetNodes()[item].SetRBSGeneratorParam(placement);
                    }
                }
                index += anchorage.GetNodes().Count;
            }

            // Every path that reaches this point returns true, so the result does not report
            // lookups that failed.
            converter.Close();
            return true;
        }

        private bool ApplyBarTypeParameters(REXFamilyConverter converter, REXRebarBarTypeDescription description, ref BarHookData barData, String barSize, String steel)
        {
            // These values stay on the shared description after the call, and the next lookup
            // overwrites them.
            description.Steel = steel;
            description.BarSize = barSize;

            // The family is looked up as a Revit rebar bar type of steel material, matching the
            // description's size and steel.
            REXFamilyType familyType = converter.GetFamily(description, EElementType.RVT, EMaterial.Steel, ECategoryType.RebarBarType);

            // When no type is found, false is returned and barData is not touched. Callers then
            // skip SetBarInfo.
            if (familyType != null)
            {
                REXFamilyType_RebarBarType barType = familyType as REXFamilyType_RebarBarType;

                // Only diameter, bend diameters and steel are copied. The size string itself is
                // not stored in barData.
                barData.BarDiameter = barType.Parameters.BarDiameter;
                barData.StandardBendDiamBar = barType.Parameters.StandardBendDiamBar;
                barData.StandardBendDiamHook = barType.Parameters.StandardBendDiamHook;
                barData.Steel = steel;

                // The sign of the angle is ignored. For example, -135 maps to the 135-degree hook
                // value, while any angle other than 90, 135 or 180, such as 45, gives Alpha = 0.0.
                int angle = Math.Abs(barData.Angle);
                switch (angle)
                {
                    case 90: barData.Alpha = barType.Parameters.BarHook.Angle90;
                        break;
                    case 135: barData.Alpha = barType.Parameters.BarHook.Angle135;
                        break;
                    case 180: barData.Alpha = barType.Parameters.BarHook.Angle180;
                        break;
                    default: barData.Alpha = 0.0;
                        break;

                }

                // The second angle is mapped to Beta with the same table: absolute value, then 90,
                // 135 or 180, else 0.0.
                switch (Math.Abs(barData.Angle2))
                {
                    case 90: barData.Beta = barType.Parameters.BarHook.Angle90;
                        break;
                    case 135: barData.Beta = barType.Parameters.BarHook.Angle135;
                        break;
                    case 180: barData.Beta = barType.Parameters.BarHook.Angle180;
                        break;
                    default: barData.Beta = 0.0;
                        break;

                }

                return true;
            }

            return false;
        }
    }
}
