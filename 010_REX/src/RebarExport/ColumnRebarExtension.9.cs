using System;
using System.Collections.Generic;
using System.Windows.Forms;
using REX.Common;
using Autodesk.RO.BarNormDb.Interop;
using REX.Geometry;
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
using ColumnReinforcement4;
using RebarDirectories;

using Autodesk.RO.Ge.Interop;

namespace RebarExport
{      
    internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
    {
        /// <summary>
        /// Walks the list positions shared by main bars, opposite bars and secondary bars, using
        /// one running index so each group reads its own diameter and steel entry. Stirrups use a
        /// second list with the index restarted at zero. Always returns true; a bar type that
        /// cannot be found only leaves that pattern unchanged.
        /// </summary>
        private bool ApplyRebarBarTypes(string comment, List<string> longDiams, List<string> longSteels, List<string> stirrDiams, List<string> stirrSteels, bool topLayer, bool skipAddedBars)
        {
            REXFamilyConverter familyConverter = new REXFamilyConverter();
            familyConverter.Settings.DatabaseAccess = EDBAccess.Full;
            REXRebarBarTypeDescription desc = new REXRebarBarTypeDescription(comment);                
            desc.Directory = ((DirectoryProvider)BarCatalog).HookAngles();

            ColumnReinforcementData extensionData = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData();
            ColumnReinforcementData.AddedReinforcement addedBars = extensionData.AddedBars;
            ColumnReinforcementData.ReinforcementSet secondaryBars = extensionData.SecondaryReinf;
            string longDiam = ""; string longBarSteel = "";
            int condition = 0;
            // Fallbacks come from the first catalog entry, so BarSizes() and HookAngles() must not
            // be empty or this throws before any group is processed.
            BarSet defaultBarSize = BarCatalog.BarSizes()[0];             
            RebarBend defaultBar = BarCatalog.BarSizes()[0].GetBar(0);             
            RebarHook defaultHook = BarCatalog.HookAngles()[0];

            ColumnReinforcementData.ColumnBarParams ycb = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().SectionParams;

            // When added bars are skipped, the index still has to move past their list entry, or
            // the secondary bars would read the values meant for the added bars.
            if (!skipAddedBars)
            {
                // The length checks keep the index read below in range. Without list entries the
                // group gets the catalog defaults, not an error.
                if (addedBars.GetMainBars().Count > 0 && longDiams.Count > condition && longSteels.Count > condition)
                {
                    longDiam = longDiams[condition];
                    longBarSteel = longSteels[condition];

                    // Patterns are rewritten only for the top layer, but the section parameters
                    // below are filled in either way.
                    if (topLayer)
                    {
                        for (int index = 0; index < addedBars.GetMainBars().Count; index++)
                        {
                            PointPattern _3331StudsLeft = addedBars.GetMainBars()[index].GetPattern();
                            // PointPattern is passed by ref and stored back through SetPattern
                            // only when a bar type was found. Patterns with no match keep their
                            // old diameter and hook values.
                            if (ApplyRebarBarFamily(familyConverter, desc, ref _3331StudsLeft, longDiam, longBarSteel))
                                addedBars.GetMainBars()[index].SetPattern(_3331StudsLeft);
                        }
                    }

                    // Only the first bar of the group sets the stored hook presets and names. Hook
                    // indexes in later bars do not reach the section parameters.
                    ycb.TopDiameter = FindShapeByName(longDiam, longBarSteel, out ycb.TopBarSelected);
                    ycb.TopBarPreset = FindHookByAngle(addedBars.GetMainBars()[0].GetPattern().StartIndex);
                    ycb.StirrupPreset = FindHookByAngle(addedBars.GetMainBars()[0].GetPattern().EndIndex);
                    ycb.TopBarSteel = longBarSteel;
                    ycb.TopDiameterName = longDiam;
                    // The cast drops any fraction, so a hook index of 135.0 is stored as "135";
                    // the sign is kept here, while the lookup switches use its absolute value.
                    ycb.TopBarName = ((int)addedBars.GetMainBars()[0].GetPattern().StartIndex).ToString();
                    ycb.StirrupName = ((int)addedBars.GetMainBars()[0].GetPattern().EndIndex).ToString();

                    condition++;
                }
                else
                {
                    ycb.TopDiameter = defaultBarSize;
                    ycb.TopBarSelected = defaultBar;
                    ycb.TopBarPreset = defaultHook;
                    ycb.StirrupPreset = defaultHook;
                    ycb.TopBarSteel = defaultBar.GetMaterial().GetName();
                    ycb.TopDiameterName = defaultBarSize.GetValue();
                    ycb.TopBarName = defaultHook.GetValue();
                    ycb.StirrupName = defaultHook.GetValue();
                }
            }
            else
            {
                // The index only moves when the group has bars, matching the branch above where it
                // moves only after a successful read.
                if (addedBars.GetMainBars().Count > 0)
                {
                    condition++;
                }
            }

            if (!skipAddedBars)
            {
                if (addedBars.GetOppositeBars().Count > 0 && longDiams.Count > condition && longSteels.Count > condition)
                {
                    longDiam = longDiams[condition];
                    longBarSteel = longSteels[condition];

                    if (topLayer)
                    {
                        for (int index = 0; index < addedBars.GetOppositeBars().Count; index++)
                        {
                            PointPattern _3431StudsRight = addedBars.GetOppositeBars()[index].GetPattern();
                            if (ApplyRebarBarFamily(familyConverter, desc, ref _3431StudsRight, longDiam, longBarSteel))
                                addedBars.GetOppositeBars()[index].SetPattern(_3431StudsRight);
                        }
                    }

                    ycb.BottomDiameter = FindShapeByName(longDiam, longBarSteel, out ycb.BottomBarSelected);
                    ycb.MountPreset = FindHookByAngle(addedBars.GetOppositeBars()[0].GetPattern().StartIndex);
                    ycb.TiePreset = FindHookByAngle(addedBars.GetOppositeBars()[0].GetPattern().EndIndex);
                    ycb.BottomDiameterSelection = longBarSteel; ycb.BottomDiameterName = longDiam;
                    ycb.BottomBarName = ((int)addedBars.GetOppositeBars()[0].GetPattern().StartIndex).ToString();
                    ycb.MountName = ((int)addedBars.GetOppositeBars()[0].GetPattern().EndIndex).ToString();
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
                if (addedBars.GetOppositeBars().Count > 0)
                {
                    condition++;
                }
            }

            // Only the first secondary entry is checked against the list length, but the loop
            // reads condition+index. With 3 secondary bars, condition 2 and 3 list entries, index
            // 1 reads entry 3 and is out of range.
            if (secondaryBars.GetMainBars().Count > 0 && longDiams.Count>condition && longSteels.Count>condition)
            {
                for (int index = 0; index < secondaryBars.GetMainBars().Count; index++)
                {
                    PointPattern _3531StudsMIddle = secondaryBars.GetMainBars()[index].GetPattern();
                    longDiam = longDiams[condition+index]; longBarSteel = longSteels[condition+index];
                    if (ApplyRebarBarFamily(familyConverter, desc, ref _3531StudsMIddle, longDiam, longBarSteel))
                        secondaryBars.GetMainBars()[index].SetPattern(_3531StudsMIddle);
                }
                condition = condition + secondaryBars.GetMainBars().Count;
            }

            // Stirrup lists are separate from the longitudinal lists, so their index starts again
            // at zero.
            condition = 0;

            ColumnReinforcementData.BarLayoutParams ycs = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().BarLayout;
            

            if (!skipAddedBars)
            {
                if (addedBars.GetStirrups().Count > 0 && stirrSteels.Count > condition && stirrDiams.Count > condition)
                {
                    longDiam = stirrDiams[condition]; longBarSteel = stirrSteels[condition];

                    if (topLayer == true)
                    {
                        for (int index = 0; index < addedBars.GetStirrups().Count; index++)
                        {
                            GeometryState _5ofStirrsFace = addedBars.GetStirrups()[index].GetShape();
                            if (ApplyStirrupFamily(familyConverter, desc, ref _5ofStirrsFace, longDiam, longBarSteel))
                                addedBars.GetStirrups()[index].SetShape(_5ofStirrsFace);
                        }
                    }

                    ycs.StirrupBarSize = FindShapeByName(longDiam, longBarSteel, out ycs.StirrupBar);
                    ycs.FirstStartHook = FindHookByAngle(addedBars.GetStirrups()[0].GetShape().StartIndex);
                    ycs.FirstEndHook = FindHookByAngle(addedBars.GetStirrups()[0].GetShape().EndIndex);
                    // With a single stirrup the second hook pair copies the first, so the second
                    // hook values are always set.
                    if (addedBars.GetStirrups().Count > 1)
                    {
                        ycs.SecondStartHook = FindHookByAngle(addedBars.GetStirrups()[1].GetShape().StartIndex);
                        ycs.SecondEndHook = FindHookByAngle(addedBars.GetStirrups()[1].GetShape().EndIndex);
                    }
                    else
                    {
                        ycs.SecondStartHook = ycs.FirstStartHook;
                        ycs.SecondEndHook = ycs.FirstEndHook;
                    }
                    ycs.StirrupSteel = longBarSteel ; ycs.StirrupBarSizeName = longDiam;
                    ycs.FirstStartHookName = ((int)addedBars.GetStirrups()[0].GetShape().StartIndex).ToString();
                    ycs.FirstEndHookName = ((int)addedBars.GetStirrups()[0].GetShape().EndIndex).ToString();
                    if (addedBars.GetStirrups().Count > 1)
                    {
                        ycs.SecondStartHookName = ((int)addedBars.GetStirrups()[1].GetShape().StartIndex).ToString();
                        ycs.SecondEndHookName = ((int)addedBars.GetStirrups()[1].GetShape().EndIndex).ToString();
                    }
                    else
                    {
                        ycs.SecondStartHookName = ycs.FirstStartHookName;
                        ycs.SecondEndHookName = ycs.FirstEndHookName;
                    }
                    condition++;
                }
                else
                {
                    ycs.StirrupBarSize = defaultBarSize;
                    ycs.StirrupBar = defaultBar;

                    // Default stirrup hooks use the third catalog hook angle, not the first as
                    // longitudinal bars do, so HookAngles() needs at least three entries here.
                    ycs.FirstStartHook = ycs.FirstEndHook = ycs.SecondStartHook = ycs.SecondEndHook= BarCatalog.HookAngles()[2];

                    ycs.StirrupSteel = defaultBar.GetMaterial().GetName();
                    ycs.StirrupBarSizeName = defaultBarSize.GetValue();
                    ycs.FirstStartHookName = BarCatalog.HookAngles()[2].GetValue();
                    ycs.FirstEndHookName = BarCatalog.HookAngles()[2].GetValue();

                    // Both branches give the same value, because the second names match the first
                    // names either way.
                    if (addedBars.GetStirrups().Count > 1)
                    {
                        ycs.SecondStartHookName = BarCatalog.HookAngles()[2].GetValue();
                        ycs.SecondEndHookName = BarCatalog.HookAngles()[2].GetValue();
                    }
                    else
                    {
                        ycs.SecondStartHookName = ycs.FirstStartHookName;
                        ycs.SecondEndHookName = ycs.FirstEndHookName;
                    }
                }
            }
            else
            {
                // Keeps the stirrup index in step when added stirrups are skipped, as is done for
                // the longitudinal groups.
                if (addedBars.GetStirrups().Count > 0)
                {
                    condition++;
                }
            }

            // As with the secondary main bars, only the first stirrup entry is bounds-checked
            // before the loop reads condition+index.
            if (secondaryBars.GetStirrups().Count > 0 && stirrSteels.Count>condition && stirrDiams.Count>condition)
            {
                for (int index = 0; index < secondaryBars.GetStirrups().Count; index++)
                {
                    GeometryState _3631StirrsMiddle = secondaryBars.GetStirrups()[index].GetShape();
                    longDiam = stirrDiams[condition+index]; longBarSteel = stirrSteels[condition+index];
                    if(ApplyStirrupFamily(familyConverter, desc, ref _3631StirrsMiddle, longDiam, longBarSteel))
                        secondaryBars.GetStirrups()[index].SetShape(_3631StirrsMiddle);
                }
                condition = condition + secondaryBars.GetStirrups().Count;
            }
            // Closes the converter only on a normal return. An exception above skips this call.
            familyConverter.Close();
            return true;
        }

        /// <summary>
        /// Copies bar diameter, standard bend diameters, steel label and hook lengths from the
        /// matching bar type into the pattern. Returns false and leaves the pattern untouched when
        /// no type matches.
        /// </summary>
        private bool ApplyRebarBarFamily(REXFamilyConverter familyConverter, REXRebarBarTypeDescription desc,ref PointPattern pattern, string longDiam, string BarSteel)
        {
            // The shared description is changed in place, so every call overwrites the size and
            // steel left by the one before.
            desc.Steel = BarSteel;
            desc.BarSize = longDiam;
            REXFamilyType family = familyConverter.GetFamily(desc, EElementType.Rebar, EMaterial.Unknown, ECategoryType.RebarType);


            if (family != null)
            {
                // The "as" cast yields null for any other family type, and the next line would
                // then throw a NullReferenceException.
                REXFamilyType_RebarBarType family1 = family as REXFamilyType_RebarBarType;
                pattern.Radius = family1.Parameters.BarDiameter;
                pattern.Width = family1.Parameters.StandardBendDiamBar;
                pattern.HookBendDiameter = family1.Parameters.StandardBendDiamHook;
                pattern.Label = BarSteel;

                // The absolute value makes -90 and 90 pick the same hook; any value other than 90,
                // 135 or 180 gives a hook length of zero.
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
        /// Same lookup as for longitudinal bars, but it reads the stirrup bend diameters and
        /// stirrup hook lengths. Start and end hook lengths go into MinParameter and MaxParameter.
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
                state.BendDiameter = family1.Parameters.StirrupBendDiamBar;
                state.OriginZ = family1.Parameters.StirrupBendDiamHook;
                state.Label = BarSteel;

                // A negative index picks the same hook as its absolute value; unlisted angles give
                // zero.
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
