/*
 * Works out which rebar bar types a spread footing's reinforcement uses and loads matching bar
 * families so their sizes flow back into the footing data. Two builder methods walk the shared
 * footing data in a fixed order: link sets, anchors and secondary link bars in one, and
 * stirrup-style bar items in the other. Each builder resolves every bar to a model bar type id,
 * either by a composed type name or by diameter and material. GenerateRebarFamilies later reads
 * size and steel lists by the same running positions. Through one family converter it copies
 * diameters, bend diameters and hook lengths into the bar geometry, and stores the chosen shape,
 * bar and hook on the top, bottom, spacing and stirrup parameters. All methods share the
 * extension's data object, the Controller and the PrimaryRebars and ExtraRebars collections.
 */
namespace FootingSpreadRebar
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using FootingReinforcement;
    using Geometry;
    using RexExtensions;
    using REX.Common;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.DB.Structure;
    using Autodesk.Revit.UI;
    using REX.Common.Geometry;
    using REX.Common.Revit;
    using REX.ContentGenerator;
    using REX.ContentGenerator.Converters;
    using REX.ContentGenerator.Families;
    using REX.DReinfFootingSpread;

    internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        /// <returns>seznam průměrů výztuží v modelu</returns>
        private List<double> GetBarDiameters()
        {
            // Collects each distinct bar diameter used by the primary and extra rebars, sorted
            // ascending; the list stays empty when there are no primary rebars.
            List<double> diameters = new List<double>();
            // Extra rebars are read only inside this branch, so a model with extra rebars but no
            // primary rebars still yields an empty list.
            if (PrimaryRebars.Count > 0)
            {
                double diameter;
                foreach (Rebar rebar in PrimaryRebars)
                {
                    diameter = Controller.GetBarDiameter(rebar.BarType);
                    // Duplicates are dropped by exact double equality, so two diameters that
                    // differ only by rounding both stay in the list.
                    if (!diameters.Contains(diameter))
                    {
                        diameters.Add(diameter);
                    }
                }
                double extraDiameter;
                // Extra rebar diameters go into the same distinct list, so a size used by both
                // groups appears once.
                foreach (Rebar rebar in ExtraRebars)
                {
                    extraDiameter = Controller.GetBarDiameter(rebar.BarType);
                    if (!diameters.Contains(extraDiameter))
                    {
                        diameters.Add(extraDiameter);
                    }
                }

                // Sorting happens after both loops. Primary diameters 16, 12, 16 and an extra
                // diameter 10 give the list 10, 12, 16.
                diameters.Sort();
                return diameters;
            }
            return diameters;
        }

        /// <summary>
        /// Builds the bar type ids in a fixed order: the first two link sets, the third and fourth
        /// link sets, the first anchor set, secondary link bars, then extra rebars lying off the
        /// element's Z axis. GenerateRebarFamilies reads its size and grade lists by this same
        /// running position, so the order must stay the same in both. A bar that finds no bar
        /// type of the model adds nothing, so later positions shift by one for each bar skipped.
        /// </summary>
        private List<int> BuildBarTypeIds(List<string> descriptions)
        {
            // Each bar that resolves to a bar type adds one id here and one text to descriptions,
            // so the two lists stay the same length and in step.
            List<int> typeIds = new List<int>();

            FootingReinforcementData data = ((ExtensionHost)ThisExtension).GetData();
            // When the caller passes null, a local list takes the texts so the adds below still
            // work, and those texts are then discarded.
            if (descriptions == null)
            {
                descriptions = new List<string>(); //jen logování stringů
            }
            else
            {
                // A list passed in is emptied first, so it ends up holding only the texts of this
                // call, in the same order as the returned ids.
                descriptions.Clear();
            }

            // This block reads both the first and the second link set.
            if (data.BarSets.LinkItems().Count > 0)
            {
                BarGeometry geometry = data.BarSets.LinkItems()[0].GetGeometry();
                RebarBarType barType = null;

                // Chooses between two lookups: with NeedsRebarUpdate, a type name built from the
                // bar's group and steel; otherwise a direct search by diameter and material.
                if (data.NeedsRebarUpdate())
                {
                    string groupName = this.FindGroupNameForBar(geometry.Diameter, geometry.Material);
                    string typeName = this.ComposeTypeName(groupName, geometry.Material);
                    // The exact name is tried first, built as group, steel, then the shortened
                    // standard name.
                    barType = this.FindBarTypeByName(typeName);
                    // pokud nemá přesnou oceli, pak oceli SRe
                    if (barType == null)
                    {
                        // When no type has the exact name, a second name is tried with the full
                        // standard name first and the group last.
                        typeName = this.ComposeFallbackTypeName(groupName, geometry.Material);
                        barType = this.FindBarTypeByName(typeName);
                    }
                }
                else
                {
                    // vyber typu vyztuže podle prumeru a materialu
                    barType = this.FindBarTypeByDiameterAndMaterial(geometry.Diameter, geometry.Material);
                }
                // A bar with no matching type adds neither an id nor a description.
                if (barType != null)
                {
                    int typeId = barType.Id.IntegerValue;
                    typeIds.Add(typeId);
                    descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescBottomBar1Text());
                }

                // Second link set, resolved the same way as the first and given its own
                // description text.
                geometry = data.BarSets.LinkItems()[1].GetGeometry();
                barType = null;
                if (data.NeedsRebarUpdate())
                {
                    string groupName = this.FindGroupNameForBar(geometry.Diameter, geometry.Material);
                    string typeName = this.ComposeTypeName(groupName, geometry.Material);
                    barType = this.FindBarTypeByName(typeName);
                    // pokud nemá přesnou oceli, pak oceli SRe
                    if (barType == null)
                    {
                        typeName = this.ComposeFallbackTypeName(groupName, geometry.Material);
                        barType = this.FindBarTypeByName(typeName);
                    }
                }
                else
                {
                    // vyber typu vyztuže podle prumeru a materialu
                    barType = this.FindBarTypeByDiameterAndMaterial(geometry.Diameter, geometry.Material);
                }
                if (barType != null)
                {
                    int typeId = barType.Id.IntegerValue;
                    typeIds.Add(typeId);
                    descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescBottomBar2Text());
                }
            }

            // The third and fourth link sets are read only when there are more than two link sets.
            if (data.BarSets.LinkItems().Count > 2)
            {
                BarGeometry geometry = data.BarSets.LinkItems()[2].GetGeometry();
                RebarBarType barType = null;

                if (data.NeedsRebarUpdate())
                {
                    string groupName = this.FindGroupNameForBar(geometry.Diameter, geometry.Material);
                    string typeName = this.ComposeTypeName(groupName, geometry.Material);
                    barType = this.FindBarTypeByName(typeName);
                    // pokud nemá přesnou oceli, pak oceli SRe
                    if (barType == null)
                    {
                        typeName = this.ComposeFallbackTypeName(groupName, geometry.Material);
                        barType = this.FindBarTypeByName(typeName);
                    }
                }
                else
                {
                    // vyber typu vyztuže podle prumeru a materialu
                    barType = this.FindBarTypeByDiameterAndMaterial(geometry.Diameter, geometry.Material);
                }
                if (barType != null)
                {
                    int typeId = barType.Id.IntegerValue;
                    typeIds.Add(typeId);
                    descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescTopBar1Text());
                }

                geometry = data.BarSets.LinkItems()[3].GetGeometry();
                barType = null;
                if (data.NeedsRebarUpdate())
                {
                    string groupName = this.FindGroupNameForBar(geometry.Diameter, geometry.Material);
                    string typeName = this.ComposeTypeName(groupName, geometry.Material);
                    barType = this.FindBarTypeByName(typeName);
                    // pokud nemá přesnou oceli, pak oceli SRe
                    if (barType == null)
                    {
                        typeName = this.ComposeFallbackTypeName(groupName, geometry.Material);
                        barType = this.FindBarTypeByName(typeName);
                    }
                }
                else
                {
                    // vyber typu vyztuže podle prumeru a materialu
                    barType = this.FindBarTypeByDiameterAndMaterial(geometry.Diameter, geometry.Material);
                }
                if (barType != null)
                {
                    int typeId = barType.Id.IntegerValue;
                    typeIds.Add(typeId);
                    descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescTopBar2Text());
                }
            }

            // Only the first anchor set's geometry is resolved, so all anchor sets together add at
            // most one id.
            if (data.BarSets.AnchorItems().Count > 0)
            {
                BarGeometry geometry = data.BarSets.AnchorItems()[0].GetGeometry();
                RebarBarType barType = null;
                if (data.NeedsRebarUpdate())
                {
                    string groupName = this.FindGroupNameForBar(geometry.Diameter, geometry.Material);
                    string typeName = this.ComposeTypeName(groupName, geometry.Material);
                    barType = this.FindBarTypeByName(typeName);
                    // pokud nemá přesnou oceli, pak oceli SRe
                    if (barType == null)
                    {
                        typeName = this.ComposeFallbackTypeName(groupName, geometry.Material);
                        barType = this.FindBarTypeByName(typeName);
                    }
                }
                else
                {
                    // vyber typu vyztuže podle prumeru a materialu
                    barType = this.FindBarTypeByDiameterAndMaterial(geometry.Diameter, geometry.Material);
                }
                if (barType != null)
                {
                    int typeId = barType.Id.IntegerValue;
                    typeIds.Add(typeId);
                    descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescDowelText());
                }
            }

            // Secondary link bars add one id per item, each resolved on its own, and are left out
            // entirely when the source program is RST.
            if (data.SourceProgram != eSourceProgram.RST && data.SecondaryBars.LinkItemsList().Count > 0)
            {
                for (int itemIndex = 0; itemIndex < data.SecondaryBars.LinkItemsList().Count; itemIndex++)
                {
                    BarGeometry geometry = data.SecondaryBars.LinkItemsList()[itemIndex].GetGeometry();
                    RebarBarType barType = null;
                    if (data.NeedsRebarUpdate())
                    {
                        string groupName = this.FindGroupNameForBar(geometry.Diameter, geometry.Material);
                        string typeName = this.ComposeTypeName(groupName, geometry.Material);
                        barType = this.FindBarTypeByName(typeName);
                        // pokud nemá přesnou oceli, pak oceli SRe
                        if (barType == null)
                        {
                            typeName = this.ComposeFallbackTypeName(groupName, geometry.Material);
                            barType = this.FindBarTypeByName(typeName);
                        }
                    }
                    else
                    {
                        // vyber typu vyztuže podle prumeru a materialu
                        barType = this.FindBarTypeByDiameterAndMaterial(geometry.Diameter, geometry.Material);
                    }
                    if (barType != null)
                    {
                        int typeId = barType.Id.IntegerValue;
                        typeIds.Add(typeId);
                        descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescArbitBarText());
                    }
                }
            }

            // Extra rebars already exist in the model, so their own type ids are taken. Only those
            // whose bar direction is off the footing element's Z axis are kept.
            if (ExtraRebars.Count > 0)
            {
                // The main element's transform supplies the Z axis that each extra rebar is
                // compared with.
                var element = ElementCounter.GetMainElement();
                // When the Controller has no converter, a new one is created from commandData for
                // the contour queries below.
                var converter = Controller.GetConverter();
                if (converter == null)
                {
                    converter = new RVTFamilyConverter(commandData, true);
                }
                // Taking absolute components makes an axis and its reverse compare equal. Basis Z
                // of (0, 0, -1) becomes (0, 0, 1).
                double[] axisZ = new double[3] { Math.Abs(element.rvtTransform.BasisZ[0]), Math.Abs(element.rvtTransform.BasisZ[1]), Math.Abs(element.rvtTransform.BasisZ[2]) };
                REXxyz contourDirection;
                REXxyz contourEnd;
                double contourLength;
                int contourCount;
                double[] barAxis;
                foreach (Rebar rebar in ExtraRebars)
                {
                    // Only the contour direction is used below; the length, count and end point
                    // are ignored.
                    converter.GetRebarContour(rebar, out contourDirection, out contourLength, out contourCount, out contourEnd);

                    // The bar direction is made sign-free in the same way as the Z axis, so a bar
                    // running down and one running up count the same.
                    double[] absDirection = new double[3] { Math.Abs(contourDirection.x), Math.Abs(contourDirection.y), Math.Abs(contourDirection.z) };
                    barAxis = absDirection;
                    // Both vectors are normalised and subtracted. A bar along (1, 0, 0) against Z
                    // (0, 0, 1) gives (0.707, 0, -0.707) with length about 1, which is over 0.01,
                    // so it is kept. A vertical bar gives length 0 and is left to
                    // BuildExtraBarTypeIds.
                    if (REXGeomUtilityBase.GetLength(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.UnitVector(barAxis),
                                REXGeomUtilityBase.UnitVector(axisZ))) > 0.01)
                    {
                        // The rebar's own type id is used directly, with no name or diameter
                        // lookup.
                        int typeId = rebar.GetTypeId().IntegerValue;
                        typeIds.Add(typeId);
                        descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescArbitBarText());
                    }
                }
            }

            return typeIds;
        }

        /// <summary>
        /// Builds the stirrup-style bar type ids and their descriptions in a fixed order: the first
        /// bar item, then secondary bar items, then extra rebars parallel to the element's Z axis.
        /// The stirrup size and grade lists of GenerateRebarFamilies are read by this order,
        /// starting again from zero. Bars that find no type are skipped, so later positions move up
        /// by one.
        /// </summary>
        private List<int> BuildExtraBarTypeIds(List<string> descriptions)
        {
            // Ids and descriptions are added in pairs, as in BuildBarTypeIds.
            List<int> typeIds = new List<int>();

            FootingReinforcementData data = ((ExtensionHost)ThisExtension).GetData();
            // A null list is replaced by a local one whose texts the caller never sees; a given
            // list is cleared so it matches the returned ids.
            if (descriptions == null)
            {
                descriptions = new List<string>(); //jen logování stringů
            }
            else
            {
                descriptions.Clear();
            }

            // Only the first bar item's hook record is resolved, so all bar items together add at
            // most one id here.
            if (data.BarSets.BarItems().Count > 0)
            {
                HookParametersRecord record = data.BarSets.BarItems()[0].GetRecord();
                RebarBarType barType = null;

                // The same two lookups as the link bars, with diameter and material taken from the
                // hook record instead of the bar geometry.
                if (data.NeedsRebarUpdate())
                {
                    string groupName = this.FindGroupNameForBar(record.Diameter, record.Material);
                    string typeName = this.ComposeTypeName(groupName, record.Material);
                    barType = this.FindBarTypeByName(typeName);
                    // pokud nemá přesnou oceli, pak oceli SRe
                    if (barType == null)
                    {
                        typeName = this.ComposeFallbackTypeName(groupName, record.Material);
                        barType = this.FindBarTypeByName(typeName);
                    }
                }
                else
                {
                    // vyber typu vyztuže podle prumeru a materialu
                    barType = this.FindBarTypeByDiameterAndMaterial(record.Diameter, record.Material);
                }
                if (barType != null)
                {
                    int typeId = barType.Id.IntegerValue;
                    typeIds.Add(typeId);
                    descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescStirrupText());
                }
            }

            // Secondary bar items add one id each and are left out when the source program is RST.
            if (data.SourceProgram != eSourceProgram.RST && data.SecondaryBars.BarItemsList().Count > 0)
            {
                for (int itemIndex = 0; itemIndex < data.SecondaryBars.BarItemsList().Count; itemIndex++)
                {
                    HookParametersRecord record = data.SecondaryBars.BarItemsList()[itemIndex].GetRecord();
                    RebarBarType barType = null;

                    if (data.NeedsRebarUpdate())
                    {
                        string groupName = this.FindGroupNameForBar(record.Diameter, record.Material);
                        string typeName = this.ComposeTypeName(groupName, record.Material);
                        barType = this.FindBarTypeByName(typeName);
                        // pokud nemá přesnou oceli, pak oceli SRe
                        if (barType == null)
                        {
                            typeName = this.ComposeFallbackTypeName(groupName, record.Material);
                            barType = this.FindBarTypeByName(typeName);
                        }
                    }
                    else
                    {
                        // vyber typu vyztuže podle prumeru a materialu
                        barType = this.FindBarTypeByDiameterAndMaterial(record.Diameter, record.Material);
                    }
                    if (barType != null)
                    {
                        int typeId = barType.Id.IntegerValue;
                        typeIds.Add(typeId);
                        descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescArbitStirText());
                    }
                }
            }

            // Extra rebars are compared with the main element's Z axis exactly as in
            // BuildBarTypeIds, but here only the parallel ones are kept.
            if (ExtraRebars.Count > 0)
            {
                var element = ElementCounter.GetMainElement();
                var converter = Controller.GetConverter();
                if (converter == null)
                {
                    converter = new RVTFamilyConverter(commandData, true);
                }
                // Absolute components make the comparison ignore whether a bar points up or down.
                double[] axisZ = new double[3] { Math.Abs(element.rvtTransform.BasisZ[0]), Math.Abs(element.rvtTransform.BasisZ[1]), Math.Abs(element.rvtTransform.BasisZ[2]) };
                double[] barAxis;
                REXxyz contourDirection;
                REXxyz contourEnd;
                double contourLength;
                int contourCount;
                foreach (Rebar rebar in ExtraRebars)
                {
                    converter.GetRebarContour(rebar, out contourDirection, out contourLength, out contourCount, out contourEnd);

                    double[] absDirection = new double[3] { Math.Abs(contourDirection.x), Math.Abs(contourDirection.y), Math.Abs(contourDirection.z) };
                    barAxis = absDirection;
                    // A vertical extra rebar gives a difference length of 0, below 0.01, so its
                    // type id is added here. A horizontal one gives about 1 and is added by
                    // BuildBarTypeIds instead. The two tests split the extra rebars between the
                    // two lists.
                    if (REXGeomUtilityBase.GetLength(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.UnitVector(barAxis),
                                REXGeomUtilityBase.UnitVector(axisZ))) < 0.01) // se stejnou osou jako rukav
                    {
                        int typeId = rebar.GetTypeId().IntegerValue;
                        typeIds.Add(typeId);
                        descriptions.Add(REX.DReinfFootingSpread.Resources.Strings.Texts.RebarDescArbitStirText());
                    }
                }
            }

            return typeIds;
        }

        /// <summary>
        /// Builds the exact bar type name that the lookups try first.
        /// </summary>
        private string ComposeTypeName(string groupName, string steel)
        {
            // The suffix comes from the standard name that the Controller reports.
            string suffix = ((FootingReinforcement.NamingSource)Controller).GetStandardName();
            // A standard name longer than four characters loses its first four. A seven-character
            // name keeps its last three, and a name of four or fewer stays whole.
            if (suffix.Length > 4)
            {
                suffix = suffix.Substring(4);
            }
            // The pieces are joined as group, dash, steel, dash, suffix.
            return REXGeomUtilityBase.ConnectString(new string[] { groupName, "-", steel, "-", suffix });
        }

        /// <summary>
        /// Builds the name that is tried only when the exact name finds no bar type.
        /// </summary>
        private string ComposeFallbackTypeName(string groupName, string steel)
        {
            string prefix = ((FootingReinforcement.NamingSource)Controller).GetStandardName();
            // Here the full, unshortened standard name comes first and the group comes last, the
            // reverse order of ComposeTypeName.
            return REXGeomUtilityBase.ConnectString(new string[] { prefix, "-", steel, "-", groupName });
        }

        /// <summary>
        /// Stores correct reinforcement types to families into Revit
        /// Calls Converters
        /// </summary>
        private bool GenerateRebarFamilies(string familyName, List<string> barSizes, List<string> steelGrades,
            List<string> stirrupBarSizes, List<string> stirrupSteelGrades,
            bool updateBars, bool skipParameters)
        {
            {
                REXFamilyConverter familyConverter;
                // One converter serves every lookup in this method and is closed only at the end.
                familyConverter = new REXFamilyConverter();
                familyConverter.Settings.DatabaseAccess = EDBAccess.FamiliesLoad_And_TypeLoad;
                // This single description object is reused for every bar; ApplyBarFamily
                // overwrites its Steel and BarSize before each lookup.
                REXRebarBarTypeDescription barTypeDescription = new REXRebarBarTypeDescription(familyName);
                barTypeDescription.Directory = ((IDirectoryProvider)Controller).GetDirectory();

                // All changes below go into the bar sets, secondary bars and parameter objects of
                // the extension's shared data.
                FootingReinforcementData data = ((ExtensionHost)ThisExtension).GetData();
                BarSetBase barSets = data.BarSets;
                SecondaryBarSet secondaryBars = data.SecondaryBars;
                string barSize = "";
                string steel = "";
                // The running position in barSizes and steelGrades. It follows the order of
                // BuildBarTypeIds: link sets 0 and 1, link sets 2 and 3, anchors, then secondary
                // link bars.
                int index = 0;
                // Fallback values taken from the first bending shape, its first item and the first
                // hook segment; these lists need at least one entry each.
                BarBendingShape defaultShape = Controller.GetBendingShapes()[0];
                BarItem defaultBar = Controller.GetBendingShapes()[0].GetItem(0);
                PolarSegment defaultHook = Controller.GetHookSegments()[0];

                FootingReinforcementData.TopBarParams topBars = data.TopBars;
                BarGeometry topGeometry;
                FootingReinforcementData.BottomBarParams bottomBars;
                BarGeometry bottomGeometry;
                FootingReinforcementData.SpacingParams spacing;
                BarGeometry anchorGeometry;
                BarGeometry secondaryGeometry;
                FootingReinforcementData.StirrupParams stirrups;
                HookParametersRecord stirrupRecord;
                HookParametersRecord secondaryRecord;

                // With skipParameters set, the parameter objects keep their values, and only index
                // is moved on so the secondary link bars below still read later positions.
                if (!skipParameters)
                {
                    // Takes entries 0 and 1 for link sets 0 and 1. When a set or either list is
                    // empty, the else branch writes defaults and index does not move.
                    if (barSets.LinkItems().Count > 0 && barSizes.Count > 0 && steelGrades.Count > 0)
                    {
                        barSize = barSizes[index];
                        steel = steelGrades[index];
                        // Only with updateBars does the link geometry get new sizes from the bar
                        // family; the parameter objects are updated either way.
                        if (updateBars)
                        {
                            topGeometry = barSets.LinkItems()[0].GetGeometry();
                            // The geometry is written back to its set only when a bar type family
                            // was found.
                            if (this.ApplyBarFamily(familyConverter, barTypeDescription, ref topGeometry, barSize, steel))
                            {
                                barSets.LinkItems()[0].SetGeometry(topGeometry);
                            }
                        }
                        // The shape and bar choice are looked up from the size and steel strings;
                        // the hook is chosen from the set's start hook angle.
                        topBars.SecondaryLayout = this.FindGroupAndBar(barSize, steel, out topBars.SecondaryBarChoice);
                        topBars.HookType = this.FindHookByAngle(barSets.LinkItems()[0].GetGeometry().StartHookAngle);

                        topBars.SecondaryBarName = steel;
                        topBars.SecondaryLayoutName = barSize;
                        // The hook name stores the start hook angle as text, such as "90", not the
                        // hook segment's own name.
                        topBars.SecondaryHookName = barSets.LinkItems()[0].GetGeometry().StartHookAngle.ToString();

                        // Moves to the entry for the second link set.
                        index++;
                        barSize = barSizes[index];
                        steel = steelGrades[index];
                        if (updateBars)
                        {
                            topGeometry = barSets.LinkItems()[1].GetGeometry();
                            if (this.ApplyBarFamily(familyConverter, barTypeDescription, ref topGeometry, barSize, steel))
                            {
                                barSets.LinkItems()[1].SetGeometry(topGeometry);
                            }
                        }

                        topBars.Layout = this.FindGroupAndBar(barSize, steel, out topBars.BarChoice);
                        topBars.BarType = this.FindHookByAngle(barSets.LinkItems()[1].GetGeometry().StartHookAngle);

                        topBars.BarName = steel;
                        topBars.LayoutName = barSize;
                        topBars.HookName = barSets.LinkItems()[1].GetGeometry().StartHookAngle.ToString();
                        index++;
                    }
                    else
                    {
                        // Defaults give every choice and name a value even when no sizes were
                        // passed in.
                        topBars.SecondaryLayout = defaultShape;
                        topBars.SecondaryBarChoice = defaultBar;
                        topBars.HookType = defaultHook;
                        topBars.Layout = defaultShape;
                        topBars.BarChoice = defaultBar;
                        topBars.BarType = defaultHook;

                        topBars.SecondaryBarName = defaultBar.GetBar().GetName();
                        topBars.SecondaryLayoutName = defaultShape.GetName();
                        topBars.SecondaryHookName = defaultHook.GetName();
                        topBars.BarName = defaultBar.GetBar().GetName();
                        topBars.LayoutName = defaultShape.GetName();
                        topBars.HookName = defaultHook.GetName();
                    }
                }
                else if (barSets.LinkItems().Count > 0)
                {
                    // Skipped parameters still move index so later sets line up with their
                    // entries.
                    index++;
                }

                bottomBars = data.BottomBars;
                if (!skipParameters)
                {
                    // Link sets 2 and 3 take the next two entries, 2 and 3 when the first block
                    // advanced by two.
                    if (barSets.LinkItems().Count > 2 && barSizes.Count > 2 && steelGrades.Count > 2)
                    {
                        barSize = barSizes[index];
                        steel = steelGrades[index];
                        if (updateBars)
                        {
                            bottomGeometry = barSets.LinkItems()[2].GetGeometry();
                            if (this.ApplyBarFamily(familyConverter, barTypeDescription, ref bottomGeometry, barSize, steel))
                            {
                                barSets.LinkItems()[2].SetGeometry(bottomGeometry);
                            }
                        }
                        bottomBars.SecondaryLayout = this.FindGroupAndBar(barSize, steel, out bottomBars.SecondaryBarChoice);
                        bottomBars.HookType = this.FindHookByAngle(barSets.LinkItems()[2].GetGeometry().StartHookAngle);

                        bottomBars.SecondaryBarName = steel;
                        bottomBars.SecondaryLayoutName = barSize;
                        bottomBars.SecondaryHookName = barSets.LinkItems()[2].GetGeometry().StartHookAngle.ToString();

                        index++;
                        barSize = barSizes[index];
                        steel = steelGrades[index];
                        if (updateBars)
                        {
                            bottomGeometry = barSets.LinkItems()[3].GetGeometry();
                            if (this.ApplyBarFamily(familyConverter, barTypeDescription, ref bottomGeometry, barSize, steel))
                            {
                                barSets.LinkItems()[3].SetGeometry(bottomGeometry);
                            }
                        }

                        bottomBars.Layout = this.FindGroupAndBar(barSize, steel, out bottomBars.BarChoice);
                        bottomBars.BarType = this.FindHookByAngle(barSets.LinkItems()[3].GetGeometry().StartHookAngle);

                        bottomBars.BarName = steel;
                        bottomBars.LayoutName = barSize;
                        bottomBars.HookName = barSets.LinkItems()[3].GetGeometry().StartHookAngle.ToString();
                        index++;
                    }
                    else
                    {
                        bottomBars.SecondaryLayout = defaultShape;
                        bottomBars.SecondaryBarChoice = defaultBar;
                        bottomBars.HookType = defaultHook;
                        bottomBars.Layout = defaultShape;
                        bottomBars.BarChoice = defaultBar;
                        bottomBars.BarType = defaultHook;

                        bottomBars.SecondaryBarName = defaultBar.GetBar().GetName();
                        bottomBars.SecondaryLayoutName = defaultShape.GetName();
                        bottomBars.SecondaryHookName = defaultHook.GetName();
                        bottomBars.BarName = defaultBar.GetBar().GetName();
                        bottomBars.LayoutName = defaultShape.GetName();
                        bottomBars.HookName = defaultHook.GetName();
                    }
                }
                else if (barSets.LinkItems().Count > 2)
                {
                    index++;
                }

                spacing = data.Spacing;
                if (!skipParameters)
                {
                    // All anchor sets share the single entry at index, matching the single anchor
                    // id BuildBarTypeIds adds.
                    if (barSets.AnchorItems().Count > 0 && barSizes.Count > index && steelGrades.Count > index)
                    {
                        barSize = barSizes[index];
                        steel = steelGrades[index];
                        if (updateBars)
                        {
                            // With updateBars, each anchor set gets the same size and steel
                            // applied to its geometry.
                            for (int itemIndex = 0; itemIndex < barSets.AnchorItems().Count; itemIndex++)
                            {
                                anchorGeometry = barSets.AnchorItems()[itemIndex].GetGeometry();
                                if (this.ApplyBarFamily(familyConverter, barTypeDescription, ref anchorGeometry, barSize, steel))
                                {
                                    barSets.AnchorItems()[itemIndex].SetGeometry(anchorGeometry);
                                }
                            }
                        }
                        // The spacing parameters take their start and end hooks from the first
                        // anchor set's start and end hook angles.
                        spacing.Layout = this.FindGroupAndBar(barSize, steel, out spacing.BarChoice);
                        spacing.BarType = this.FindHookByAngle(barSets.AnchorItems()[0].GetGeometry().StartHookAngle);
                        spacing.SecondaryBarType = this.FindHookByAngle(barSets.AnchorItems()[0].GetGeometry().EndHookAngle);

                        spacing.BarName = steel;
                        spacing.LayoutName = barSize;
                        spacing.HookName = barSets.AnchorItems()[0].GetGeometry().StartHookAngle.ToString();
                        spacing.SecondaryName = barSets.AnchorItems()[0].GetGeometry().EndHookAngle.ToString();
                        index++;
                    }
                    else
                    {
                        // Defaults use the first hook segment for both ends.
                        spacing.Layout = defaultShape;
                        spacing.BarChoice = defaultBar;
                        spacing.BarType = defaultHook;
                        spacing.SecondaryBarType = defaultHook;
                        spacing.BarName = defaultBar.GetBar().GetName();
                        spacing.LayoutName = defaultShape.GetName();
                        spacing.HookName = defaultHook.GetName();
                        spacing.SecondaryName = defaultHook.GetName();
                    }
                }
                else if (barSets.AnchorItems().Count > 0)
                {
                    index++;
                }

                // Secondary link bars are applied whether or not skipParameters or updateBars are
                // set, and only when both lists hold an entry for every item. With index 5 and two
                // items, both lists need at least 7 entries, and positions 5 and 6 are used.
                if (secondaryBars.LinkItemsList().Count > 0 && barSizes.Count >= index + secondaryBars.LinkItemsList().Count && steelGrades.Count >= index + secondaryBars.LinkItemsList().Count)
                {
                    for (int itemIndex = 0; itemIndex < secondaryBars.LinkItemsList().Count; itemIndex++)
                    {
                        secondaryGeometry = secondaryBars.LinkItemsList()[itemIndex].GetGeometry();
                        barSize = barSizes[index + itemIndex];
                        steel = steelGrades[index + itemIndex];

                        if (this.ApplyBarFamily(familyConverter, barTypeDescription, ref secondaryGeometry, barSize, steel))
                        {
                            secondaryBars.LinkItemsList()[itemIndex].SetGeometry(secondaryGeometry);
                        }
                    }
                    // Moves past all secondary link entries.
                    index += secondaryBars.LinkItemsList().Count;
                }
                // The stirrup lists are separate, so their positions start again at zero,
                // following BuildExtraBarTypeIds.
                index = 0;
                stirrups = data.Stirrups;
                if (!skipParameters)
                {
                    // Stirrup entry 0 is used for every bar item, matching the one id
                    // BuildExtraBarTypeIds adds for them.
                    if (barSets.BarItems().Count > 0 && stirrupSteelGrades.Count > 0 && stirrupBarSizes.Count > 0)
                    {
                        barSize = stirrupBarSizes[index];
                        steel = stirrupSteelGrades[index];
                        if (updateBars)
                        {
                            for (int itemIndex = 0; itemIndex < barSets.BarItems().Count; itemIndex++)
                            {
                                stirrupRecord = barSets.BarItems()[itemIndex].GetRecord();
                                // Bar items hold hook records rather than bar geometry, so
                                // ApplyRebarBarType updates them instead of ApplyBarFamily.
                                if (this.ApplyRebarBarType(familyConverter, barTypeDescription, ref stirrupRecord, barSize, steel))
                                {
                                    barSets.BarItems()[itemIndex].SetRecord(stirrupRecord);
                                }
                            }
                        }
                        stirrups.Layout = this.FindGroupAndBar(barSize, steel, out stirrups.BarChoice);
                        stirrups.BarType = this.FindHookByAngle(barSets.BarItems()[0].GetRecord().StartHookAngle);

                        stirrups.BarName = steel;
                        stirrups.LayoutName = barSize;
                        stirrups.HookName = barSets.BarItems()[0].GetRecord().StartHookAngle.ToString();
                        index++;
                    }
                    else
                    {
                        stirrups.Layout = defaultShape;
                        stirrups.BarChoice = defaultBar;
                        // The stirrup default hook is the third hook segment, not the first, so at
                        // least three hook segments are needed here.
                        stirrups.BarType = Controller.GetHookSegments()[2];

                        stirrups.BarName = defaultBar.GetBar().GetName();
                        stirrups.LayoutName = defaultShape.GetName();
                        stirrups.HookName = Controller.GetHookSegments()[2].GetName();
                    }
                }
                else if (barSets.BarItems().Count > 0)
                {
                    index++;
                }

                // Secondary bar items take stirrup entries from index onward, one per item, only
                // when both stirrup lists cover every item.
                if (secondaryBars.BarItemsList().Count > 0 && stirrupSteelGrades.Count >= index + secondaryBars.BarItemsList().Count && stirrupBarSizes.Count >= index + secondaryBars.BarItemsList().Count)
                {
                    for (int itemIndex = 0; itemIndex < secondaryBars.BarItemsList().Count; itemIndex++)
                    {
                        secondaryRecord = secondaryBars.BarItemsList()[itemIndex].GetRecord();
                        barSize = stirrupBarSizes[index + itemIndex];
                        steel = stirrupSteelGrades[index + itemIndex];
                        if (this.ApplyRebarBarType(familyConverter, barTypeDescription, ref secondaryRecord, barSize, steel))
                        {
                            secondaryBars.BarItemsList()[itemIndex].SetRecord(secondaryRecord);
                        }
                    }
                    index += secondaryBars.BarItemsList().Count;
                }
                // Closed only after the last lookup, since every ApplyBarFamily and
                // ApplyRebarBarType call above uses this converter.
                familyConverter.Close();
            }
            // The result is true whenever the method finishes; a missing family only leaves that
            // bar unchanged.
            return true;
        }

        /// <summary>
        /// Looks up the bar type family for one size and steel and copies its dimensions into the
        /// geometry. Returns false, leaving the geometry untouched, when no family is found, so
        /// callers write the geometry back only on true.
        /// </summary>
        private bool ApplyBarFamily(
            REXFamilyConverter familyConverter,
            REXRebarBarTypeDescription barTypeDescription,
            ref BarGeometry geometry,
            string barSize, string steel)
        {
            // The shared description is changed in place, so it holds the last bar's size and
            // steel after each call.
            barTypeDescription.Steel = steel;
            barTypeDescription.BarSize = barSize;
            // The lookup asks for a rebar bar type category with default element type and
            // material.
            REXFamilyType familyType = familyConverter.GetFamily(barTypeDescription, EElementType.Default, EMaterial.Default, ECategoryType.RebarBarType);
            if (familyType != null)
            {
                REXFamilyType_RebarBarType rebarFamilyType = familyType as REXFamilyType_RebarBarType;
                // Diameter, bar bend diameter and hook bend diameter all come from the found type,
                // and the material is set to the requested steel.
                geometry.Diameter = rebarFamilyType.Parameters.BarDiameter;
                geometry.BendDiameter = rebarFamilyType.Parameters.StandardBendDiamBar;
                geometry.HookBendDiameter = rebarFamilyType.Parameters.StandardBendDiamHook;
                geometry.Material = steel;
                // The sign of the hook angle is dropped, so -135 and 135 both pick the 135-degree
                // hook length.
                int hookAngle = Math.Abs(geometry.StartHookAngle);
                switch (hookAngle)
                {
                    case 90:
                        geometry.StartHookLength = rebarFamilyType.Parameters.BarHook.Angle90;
                        break;
                    case 135:
                        geometry.StartHookLength = rebarFamilyType.Parameters.BarHook.Angle135;
                        break;
                    case 180:
                        geometry.StartHookLength = rebarFamilyType.Parameters.BarHook.Angle180;
                        break;
                    // Any angle other than 90, 135 or 180, including 0, gives a start hook length
                    // of 0.
                    default:
                        geometry.StartHookLength = 0;
                        break;
                }
                // The end hook follows the same rule: an end angle of -90 takes the 90-degree
                // length, and 45 gives 0.
                switch (Math.Abs(geometry.EndHookAngle))
                {
                    case 90:
                        geometry.EndHookLength = rebarFamilyType.Parameters.BarHook.Angle90;
                        break;
                    case 135:
                        geometry.EndHookLength = rebarFamilyType.Parameters.BarHook.Angle135;
                        break;
                    case 180:
                        geometry.EndHookLength = rebarFamilyType.Parameters.BarHook.Angle180;
                        break;
                    default:
                        geometry.EndHookLength = 0;
                        break;
                }
                // True tells the caller that the geometry now holds the family's values and should
                // be stored.
                return true;
            }
            return false;
        }
    }
}
