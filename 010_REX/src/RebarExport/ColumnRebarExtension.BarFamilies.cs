/*
 * Matches lists of bar size and steel names to the column's reinforcement. For each group of bars
 * it looks up a rebar bar type in the family database, copies that type's diameter, bend diameters
 * and hook values onto each bar, and records the chosen sizes, steels and hooks in the extension's
 * section and layout parameters. ApplyRebarBarTypes visits the groups in a fixed order: added
 * bars, extra bars, secondary bars, then stirrups. A running index pairs each group with its entry
 * in the name lists. ApplyRebarBarFamily and ApplyStirrupFamily do the per-bar lookup; they share
 * one converter and one description object, and each call overwrites the description. Added bars,
 * extra bars and added stirrups with no matching list entry get catalog defaults in the parameters
 * instead.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using REX.Common;
using Autodesk.RO.BarNormDb.Interop;
using REX.Common.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using App.Dialogs;
using System.Xml.Serialization;
using RebarModel;
using GroupedUnitModel;
using PlainUnitModel;
using ReinforcedColumn;
using GeometryModel;
using RebarGeometry;
using ColumnReinforcement.Calculation;
using RebarGenerator;

using Autodesk.RO.Ge.Interop;

namespace RebarExport
{      
    internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
    {
        /// <summary>
        /// Example for the main-bar lists: with added bars, extra bars, three secondary bars and
        /// five entries in each list, added bars read entry 0, extra bars entry 1 and the secondary
        /// bars entries 2, 3 and 4. With no added bars, extra bars read entry 0. The stirrup lists
        /// are indexed the same way, starting again at 0. Added and extra bars and added stirrups
        /// are reshaped only when topLayer is true; secondary bars and stirrups are reshaped either
        /// way. The method returns true on every path.
        /// </summary>
        private bool ApplyRebarBarTypes(string comment, List<string> longDiams, List<string> longSteels, List<string> stirrDiams, List<string> stirrSteels, bool topLayer, bool skipAddedBars)
        {
            // One converter serves every lookup below and is closed at the end of the method.
            REXFamilyConverter familyConverter = new REXFamilyConverter();
            familyConverter.Settings.DatabaseAccess = EDBAccess.Full;
            // This one description is reused for all lookups. The helpers overwrite its Steel and
            // BarSize on each call, so only the comment and directory set here carry across calls.
            REXRebarBarTypeDescription desc = new REXRebarBarTypeDescription(comment);                
            desc.Directory = ((RebarGenerator.DirectoryProvider)BarCatalog).HookAngles();

            ColumnReinforcementData extensionData = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData();
            ColumnReinforcementData.AddedReinforcement addedBars = extensionData.AddedBars;
            ColumnReinforcementData.ReinforcementSet secondaryBars = extensionData.SecondaryReinf;
            string longDiam = ""; string longBarSteel = "";
            // condition is the running position in the name lists. Each group that is present
            // consumes one entry, and secondary groups consume one entry per bar.
            int condition = 0;
            // Fallbacks for a group without an entry: the first bar size, its first bar and the
            // first hook angle in the catalog.
            BarSet defaultBarSize = BarCatalog.BarSizes[0];             
            RebarBend defaultBar = BarCatalog.BarSizes[0].GetBar(0);             
            RebarHook defaultHook = BarCatalog.HookAngles[0];

            // Section parameters that receive the top (added bars) and bottom (extra bars)
            // selections.
            ColumnReinforcementData.ColumnBarParams ycb = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().SectionParams;

            if (!skipAddedBars)
            {
                // This branch needs at least one added bar and an entry at the current position in
                // both lists. Otherwise the defaults below are written and no entry is consumed.
                if (addedBars.Bars().Count > 0 && longDiams.Count > condition && longSteels.Count > condition)
                {
                    longDiam = longDiams[condition];
                    longBarSteel = longSteels[condition];

                    if (topLayer)
                    {
                        // Each pattern is read, changed by ref and stored back only when a family
                        // was found, so a bar with no matching type keeps its old data.
                        for (int index = 0; index < addedBars.Bars().Count; index++)
                        {
                            PointPattern _3331StudsLeft = addedBars.Bars()[index].GetShapeData();
                            if (ApplyRebarBarFamily(familyConverter, desc, ref _3331StudsLeft, longDiam, longBarSteel))
                                addedBars.Bars()[index].SetShapeData(_3331StudsLeft);
                        }
                    }

                    // The hook presets and names come from the first added bar's start and end
                    // index, whether or not topLayer reshaped the bars.
                    ycb.TopDiameter = FindShapeByName(longDiam, longBarSteel, out ycb.TopBarSelected);
                    ycb.TopBarPreset = FindHookByAngle(addedBars.Bars()[0].GetShapeData().StartIndex);
                    ycb.StirrupPreset = FindHookByAngle(addedBars.Bars()[0].GetShapeData().EndIndex);
                    ycb.TopDiameterSelection = longBarSteel;
                    ycb.TopDiameterName = longDiam;
                    ycb.TopBarName = addedBars.Bars()[0].GetShapeData().StartIndex.ToString();
                    ycb.StirrupName = addedBars.Bars()[0].GetShapeData().EndIndex.ToString();

                    condition++;
                }
                else
                {
                    // With no added bars or no entry left, the top selections fall back to the
                    // first catalog size, bar and hook, and the names are taken from those same
                    // objects.
                    ycb.TopDiameter = defaultBarSize;
                    ycb.TopBarSelected = defaultBar;
                    ycb.TopBarPreset = defaultHook;
                    ycb.StirrupPreset = defaultHook;
                    ycb.TopDiameterSelection = defaultBar.GetMaterial().GetName();
                    ycb.TopDiameterName = defaultBarSize.GetValue();
                    ycb.TopBarName = defaultHook.GetValue();
                    ycb.StirrupName = defaultHook.GetValue();
                }
            }
            else
            {
                // Skipped added bars still consume their entry, so extra and secondary bars read
                // the same positions as when nothing is skipped.
                if (addedBars.Bars().Count > 0)
                {
                    condition++;
                }
            }

            if (!skipAddedBars)
            {
                // Same rule as for added bars, applied to the extra bars at the next free
                // position.
                if (addedBars.ExtraBars().Count > 0 && longDiams.Count > condition && longSteels.Count > condition)
                {
                    longDiam = longDiams[condition];
                    longBarSteel = longSteels[condition];

                    if (topLayer)
                    {
                        for (int index = 0; index < addedBars.ExtraBars().Count; index++)
                        {
                            PointPattern _3431StudsRight = addedBars.ExtraBars()[index].GetShapeData();
                            if (ApplyRebarBarFamily(familyConverter, desc, ref _3431StudsRight, longDiam, longBarSteel))
                                addedBars.ExtraBars()[index].SetShapeData(_3431StudsRight);
                        }
                    }

                    // The bottom, mount and tie presets come from the first extra bar's start and
                    // end index.
                    ycb.BottomDiameter = FindShapeByName(longDiam, longBarSteel, out ycb.BottomBarSelected);
                    ycb.MountPreset = FindHookByAngle(addedBars.ExtraBars()[0].GetShapeData().StartIndex);
                    ycb.TiePreset = FindHookByAngle(addedBars.ExtraBars()[0].GetShapeData().EndIndex);
                    ycb.BottomDiameterSelection = longBarSteel; ycb.BottomDiameterName = longDiam;
                    ycb.BottomBarName = addedBars.ExtraBars()[0].GetShapeData().StartIndex.ToString();
                    ycb.MountName = addedBars.ExtraBars()[0].GetShapeData().EndIndex.ToString();
                    condition++;
                }
                else
                {
                    ycb.BottomDiameter = defaultBarSize;
                    ycb.BottomBarSelected = defaultBar;
                    ycb.MountPreset = defaultHook;
                    ycb.TiePreset = defaultHook;
                    ycb.BottomDiameterSelection = defaultBar.GetMaterial().GetName();
                    ycb.BottomDiameterName = defaultBarSize.GetValue();
                    ycb.BottomBarName = defaultHook.GetValue();
                    ycb.MountName = defaultHook.GetValue();
                }
            }
            else
            {
                // As with the added bars, a skipped but present group of extra bars still uses up
                // one entry.
                if (addedBars.ExtraBars().Count > 0)
                {
                    condition++;
                }
            }

            // Each secondary bar reads entry condition+index; the loop stops at the end of the
            // lists, so bars past the last entry keep their patterns unchanged.
            if (secondaryBars.Bars().Count > 0 && longDiams.Count>condition && longSteels.Count>condition)
            {
                for (int index = 0; index < secondaryBars.Bars().Count && longDiams.Count > condition + index && longSteels.Count > condition + index; index++)
                {
                    PointPattern _3531StudsMIddle = secondaryBars.Bars()[index].GetShapeData();
                    // Example: with condition at 2 and three secondary bars, bars 0, 1 and 2 take
                    // entries 2, 3 and 4.
                    longDiam = longDiams[condition+index]; longBarSteel = longSteels[condition+index];
                    if (ApplyRebarBarFamily(familyConverter, desc, ref _3531StudsMIddle, longDiam, longBarSteel))
                        secondaryBars.Bars()[index].SetShapeData(_3531StudsMIddle);
                }
                // Moves the position past every secondary bar, counting any that the loop stopped
                // short of.
                condition = condition + secondaryBars.Bars().Count;
            }

            // Stirrups use their own pair of lists, so the position starts again at zero.
            condition = 0;

            // Layout parameters that receive the stirrup size, steel and hook selections.
            ColumnReinforcementData.BarLayoutParams ycs = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().BarLayout;
            

            if (!skipAddedBars)
            {
                // Same entry rule as for the main bars, but read from the stirrup lists.
                if (addedBars.Stirrups().Count > 0 && stirrSteels.Count > condition && stirrDiams.Count > condition)
                {
                    longDiam = stirrDiams[condition]; longBarSteel = stirrSteels[condition];

                    if (topLayer == true)
                    {
                        for (int index = 0; index < addedBars.Stirrups().Count; index++)
                        {
                            GeometryState _5ofStirrsFace = addedBars.Stirrups()[index].GetGeometryState();
                            if (ApplyStirrupFamily(familyConverter, desc, ref _5ofStirrsFace, longDiam, longBarSteel))
                                addedBars.Stirrups()[index].SetGeometryState(_5ofStirrsFace);
                        }
                    }

                    // MainBarSet and MainBar here hold the stirrup's size and bar, found from the
                    // stirrup entry.
                    ycs.MainBarSet = FindShapeByName(longDiam, longBarSteel, out ycs.MainBar);
                    ycs.FirstStirrupHook = FindHookByAngle(addedBars.Stirrups()[0].GetGeometryState().StartIndex);
                    ycs.SecondStirrupHook = FindHookByAngle(addedBars.Stirrups()[0].GetGeometryState().EndIndex);
                    // A second added stirrup supplies the tie hooks; with only one stirrup, the
                    // tie hooks repeat the stirrup hooks.
                    if (addedBars.Stirrups().Count > 1)
                    {
                        ycs.FirstTieHook = FindHookByAngle(addedBars.Stirrups()[1].GetGeometryState().StartIndex);
                        ycs.SecondTieHook = FindHookByAngle(addedBars.Stirrups()[1].GetGeometryState().EndIndex);
                    }
                    else
                    {
                        ycs.FirstTieHook = ycs.FirstStirrupHook;
                        ycs.SecondTieHook = ycs.SecondStirrupHook;
                    }
                    ycs.MainBarName = longBarSteel ; ycs.MainBarSetName = longDiam;
                    ycs.FirstStirrupName = addedBars.Stirrups()[0].GetGeometryState().StartIndex.ToString();
                    ycs.SecondStirrupName = addedBars.Stirrups()[0].GetGeometryState().EndIndex.ToString();
                    if (addedBars.Stirrups().Count > 1)
                    {
                        ycs.FirstTieName = addedBars.Stirrups()[1].GetGeometryState().StartIndex.ToString();
                        ycs.SecondTieName = addedBars.Stirrups()[1].GetGeometryState().EndIndex.ToString();
                    }
                    else
                    {
                        ycs.FirstTieName = ycs.FirstStirrupName;
                        ycs.SecondTieName = ycs.SecondStirrupName;
                    }
                    condition++;
                }
                else
                {
                    ycs.MainBarSet = defaultBarSize;
                    ycs.MainBar = defaultBar;

                    // The stirrup defaults use the catalog hook at position 2 for all four hooks,
                    // whereas the main-bar defaults use position 0.
                    ycs.FirstStirrupHook = ycs.SecondStirrupHook = ycs.FirstTieHook = ycs.SecondTieHook= BarCatalog.HookAngles[2];

                    ycs.MainBarName = defaultBar.GetMaterial().GetName();
                    ycs.MainBarSetName = defaultBarSize.GetValue();
                    ycs.FirstStirrupName = BarCatalog.HookAngles[2].GetValue();
                    ycs.SecondStirrupName = BarCatalog.HookAngles[2].GetValue();

                    if (addedBars.Stirrups().Count > 1)
                    {
                        ycs.FirstTieName = BarCatalog.HookAngles[2].GetValue();
                        ycs.SecondTieName = BarCatalog.HookAngles[2].GetValue();
                    }
                    else
                    {
                        ycs.FirstTieName = ycs.FirstStirrupName;
                        ycs.SecondTieName = ycs.SecondStirrupName;
                    }
                }
            }
            else
            {
                // A skipped but present set of added stirrups still consumes one stirrup entry
                // before the secondary stirrups are read.
                if (addedBars.Stirrups().Count > 0)
                {
                    condition++;
                }
            }

            // As with the secondary main bars, the loop stops at the end of the stirrup lists.
            if (secondaryBars.Stirrups().Count > 0 && stirrSteels.Count>condition && stirrDiams.Count>condition)
            {
                for (int index = 0; index < secondaryBars.Stirrups().Count && stirrSteels.Count > condition + index && stirrDiams.Count > condition + index; index++)
                {
                    GeometryState _3631StirrsMiddle = secondaryBars.Stirrups()[index].GetGeometryState();
                    // Example: with one added stirrup consuming entry 0, secondary stirrups 0 and
                    // 1 read stirrup entries 1 and 2.
                    longDiam = stirrDiams[condition+index]; longBarSteel = stirrSteels[condition+index];
                    if(ApplyStirrupFamily(familyConverter, desc, ref _3631StirrsMiddle, longDiam, longBarSteel))
                        secondaryBars.Stirrups()[index].SetGeometryState(_3631StirrsMiddle);
                }
                condition = condition + secondaryBars.Stirrups().Count;
            }
            // Closed only after every group has been processed, since all lookups share this
            // converter.
            familyConverter.Close();
            return true;
        }

        /// <summary>
        /// Sets the shared description's steel and size, then asks the converter for a matching
        /// rebar bar type. If one is found, its diameter, standard bend diameters and bar hook
        /// values are copied into pattern and true is returned. If none is found, it returns false
        /// and pattern is left untouched, so the caller stores nothing.
        /// </summary>
        private bool ApplyRebarBarFamily(REXFamilyConverter familyConverter, REXRebarBarTypeDescription desc,ref PointPattern pattern, string longDiam, string BarSteel)
        {
            desc.Steel = BarSteel;
            desc.BarSize = longDiam;
            REXFamilyType family = familyConverter.GetFamily(desc, EElementType.Rebar, EMaterial.Unknown, ECategoryType.RebarType);


            if (family != null)
            {
                REXFamilyType_RebarBarType family1 = family as REXFamilyType_RebarBarType;
                // Radius carries the bar diameter, while Width and WebThickness carry the standard
                // bend diameters for the bar body and for the hook.
                pattern.Radius = family1.Parameters.BarDiameter;
                pattern.Width = family1.Parameters.StandardBendDiamBar;
                pattern.WebThickness = family1.Parameters.StandardBendDiamHook;
                // The steel name is kept on the pattern as its label.
                pattern.Label = BarSteel;

                // The sign of StartIndex is ignored, so -135 and 135 both select Angle135. Any
                // other value, such as 0 or 45, sets the start angle to 0.
                int x1 = System.Math.Abs(pattern.StartIndex);

                switch (x1)
                {
                    case 90:
                        pattern.StartAngle = family1.Parameters.BarHook.Angle90;
                        break;
                    case 135:
                        pattern.StartAngle = family1.Parameters.BarHook.Angle135;
                        break;
                    case 180:
                        pattern.StartAngle = family1.Parameters.BarHook.Angle180;
                        break;
                    default:
                        pattern.StartAngle = 0;
                        break;
                }

                // EndIndex follows the same mapping to set the end hook value.
                switch (System.Math.Abs(pattern.EndIndex))
                {
                    case 90:
                        pattern.EndAngle = family1.Parameters.BarHook.Angle90;
                        break;
                    case 135:
                        pattern.EndAngle = family1.Parameters.BarHook.Angle135;
                        break;
                    case 180:
                        pattern.EndAngle = family1.Parameters.BarHook.Angle180;
                        break;
                    default:
                        pattern.EndAngle = 0;
                        break;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Works like ApplyRebarBarFamily but writes the stirrup values of the found type into a
        /// GeometryState. OriginX gets the bar diameter, OriginY and OriginZ get the stirrup bend
        /// diameters for bar and hook, and MinParameter and MaxParameter get the stirrup hook
        /// values. It returns false and leaves state unchanged when no type matches.
        /// </summary>
        private bool ApplyStirrupFamily(REXFamilyConverter familyConverter, REXRebarBarTypeDescription desc, ref GeometryState state, string stirrDiam, string BarSteel)
        {
            desc.Steel = BarSteel;
            desc.BarSize = stirrDiam;
            REXFamilyType family = familyConverter.GetFamily(desc, EElementType.Rebar, EMaterial.Unknown, ECategoryType.RebarType);


            if (family != null)
            {
                REXFamilyType_RebarBarType family1 = family as REXFamilyType_RebarBarType;
                state.OriginX = family1.Parameters.BarDiameter;                
                state.OriginY = family1.Parameters.StirrupBendDiamBar;
                state.OriginZ = family1.Parameters.StirrupBendDiamHook;
                state.Label = BarSteel;

                // Example: a StartIndex of -90 gives 90 and stores StirrupHook.Angle90 in
                // MinParameter; an index that is not 90, 135 or 180 stores 0.
                int x1 = System.Math.Abs(state.StartIndex);

                switch (x1)
                {
                    case 90:
                        state.MinParameter = family1.Parameters.StirrupHook.Angle90;
                        break;
                    case 135:
                        state.MinParameter = family1.Parameters.StirrupHook.Angle135;
                        break;
                    case 180:
                        state.MinParameter = family1.Parameters.StirrupHook.Angle180;
                        break;
                    default:
                        state.MinParameter = 0;
                        break;
                }

                // The end index fills MaxParameter by the same rule, using the stirrup hook values
                // rather than the bar hook values.
                switch (System.Math.Abs(state.EndIndex))
                {
                    case 90:
                        state.MaxParameter = family1.Parameters.StirrupHook.Angle90;
                        break;
                    case 135:
                        state.MaxParameter = family1.Parameters.StirrupHook.Angle135;
                        break;
                    case 180:
                        state.MaxParameter = family1.Parameters.StirrupHook.Angle180;
                        break;
                    default:
                        state.MaxParameter = 0;
                        break;
                }
                return true;
            }
            return false;
        }
    }
}
