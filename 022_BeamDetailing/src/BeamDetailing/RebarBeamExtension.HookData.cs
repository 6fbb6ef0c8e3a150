/*
 * Fills rebar placement and hook records with bar diameter, bend diameters, hook lengths and hook
 * angles. The values come either from a family bar type found through a converter or from an entry
 * of a steel parameter table that the record's hook type index picks. The table loaders come in
 * pairs: one writes a BarHookData and the other a RebarPlacement. One pair reads hooks through
 * BarLookup with radian angles, and the other reads them through HookItem and AngleConverter. Each
 * loader returns false without touching the record when its lookup fails. A last helper counts the
 * bars in a result set's shape.
 */
using BarNorms;
using HookModels;
using RebarHooks;
using AngleConversion;
namespace BeamDetailing
{
    using PlacementModels;
    using System;
    using Autodesk.Revit.DB.Structure;
    using System.Collections.Generic;
    using REX.Common;
    using REX.ContentGenerator.Families;
    using REX.ContentGenerator.Converters;
    using BeamDesign;

    partial class RebarBeamExtension : REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        #region Methods

        /// <summary>
        /// Finds the family bar type for the given size and steel. It copies that type's bar and
        /// bend diameters onto the placement, then picks hook lengths from the type's stirrup hook
        /// table. Returns false when the converter finds no family type.
        /// </summary>
        private bool ApplyRebarBarType(REXFamilyConverter converter, REXRebarBarTypeDescription description,
            ref RebarPlacement placement, string barSize, string steel)
        {
            // Steel and size are written into the caller's description before the lookup, so the
            // description keeps them even when false is returned.
            description.Steel = steel;
            description.BarSize = barSize;
            REXFamilyType familyType = converter.GetFamily(description,
                EElementType.Rebar, EMaterial.Steel, ECategoryType.Model);
            if (familyType != null)
            {
                REXFamilyType_RebarBarType barType = familyType
                    as REXFamilyType_RebarBarType;
                placement.BarDiameter = barType.Parameters.BarDiameter;
                placement.BendDiameter = barType.Parameters.StirrupBendDiamBar;
                placement.HookBendDiameter = barType.Parameters.StirrupBendDiamHook;
                placement.Steel = steel;
                // The length is chosen by the angle already on the placement, so angles must be
                // set before this call. The sign is dropped, so -90 and 90 both get the 90-degree
                // length, and any other angle, such as 45, gets length 0.
                switch (Math.Abs(placement.StartHookAngle))
                {
                    case 90:
                        placement.StartHookLength = barType.Parameters.StirrupHook.Angle90;
                        break;
                    case 135:
                        placement.StartHookLength = barType.Parameters.StirrupHook.Angle135;
                        break;
                    case 180:
                        placement.StartHookLength = barType.Parameters.StirrupHook.Angle180;
                        break;
                    default:
                        placement.StartHookLength = 0;
                        break;
                }
                // Same selection for the end hook, made independently of the start hook.
                switch (Math.Abs(placement.EndHookAngle))
                {
                    case 90:
                        placement.EndHookLength = barType.Parameters.StirrupHook.Angle90;
                        break;
                    case 135:
                        placement.EndHookLength = barType.Parameters.StirrupHook.Angle135;
                        break;
                    case 180:
                        placement.EndHookLength = barType.Parameters.StirrupHook.Angle180;
                        break;
                    default:
                        placement.EndHookLength = 0;
                        break;
                }
                return true;
            }
            return false;
        }

        private bool LoadHookData(ref BarHookData hookData, BarLists.SteelParameters parameters)
        {
            // Valid indexes run from 0 to Bars.Length - 1. An empty table rejects every index, and
            // a rejected index leaves hookData unchanged.
            if (hookData.HookTypeIndex < 0 || hookData.HookTypeIndex > parameters.Bars.Length - 1)
                return false;
            BarNormResult result = parameters.Bars[hookData.HookTypeIndex];
            hookData.BendDiameter = result.BendDiameter;
            hookData.Diameter = result.Diameter;
            hookData.HookBendDiameter = result.HookBendDiameter;
            RebarHookType rebarHookType = result.StartHook as RebarHookType;
            double number = BarLookup.GetHookLengthFactor(rebarHookType);
            // Hook length is a multiple of the bar diameter: a factor of 10 on a bar of diameter
            // 12 gives 120.
            hookData.StartHookLength = number * result.Diameter;
            // The angle comes back in radians and is rounded to whole degrees, so π/2 becomes 90
            // and 3π/4 becomes 135.
            hookData.StartHookAngle = (int)Math.Round(BarLookup.GetHookAngle(rebarHookType) * 180 / Math.PI);
            rebarHookType = result.EndHook as RebarHookType;
            number = BarLookup.GetHookLengthFactor(rebarHookType);
            hookData.EndHookLength = number * result.Diameter;
            hookData.EndHookAngle = (int)Math.Round(BarLookup.GetHookAngle(rebarHookType) * 180 / Math.PI);
            return true;
        }

        /// <summary>
        /// Same steps as LoadHookData, but the values go into a RebarPlacement, where the diameter
        /// is stored as BarDiameter.
        /// </summary>
        private bool LoadBarHookData(
            ref RebarPlacement placement,
            BarLists.SteelParameters parameters)
        {
            if (placement.HookTypeIndex < 0 || placement.HookTypeIndex > parameters.Bars.Length - 1)
                return false;
            BarNormResult result = parameters.Bars[placement.HookTypeIndex];
            placement.BendDiameter = result.BendDiameter;
            placement.BarDiameter = result.Diameter;
            placement.HookBendDiameter = result.HookBendDiameter;
            RebarHookType rebarHookType = result.StartHook as RebarHookType;
            double number = BarLookup.GetHookLengthFactor(rebarHookType);
            placement.StartHookLength = number * result.Diameter;
            placement.StartHookAngle = (int)Math.Round(BarLookup.GetHookAngle(rebarHookType) * 180 / Math.PI);
            rebarHookType = result.EndHook as RebarHookType;
            number = BarLookup.GetHookLengthFactor(rebarHookType);
            placement.EndHookLength = number * result.Diameter;
            placement.EndHookAngle = (int)Math.Round(BarLookup.GetHookAngle(rebarHookType) * 180 / Math.PI);
            return true;
        }

        /// <summary>
        /// Variant of LoadHookData for tables whose hooks are HookItem objects. The length factor
        /// and the angle come from the hook itself, and the angle goes through
        /// AngleConverter.ToBendAngle instead of radian-to-degree rounding.
        /// </summary>
        private bool LoadHookDataFromHookType(ref BarHookData hookData, BarLists.SteelParameters parameters)
        {
            if (hookData.HookTypeIndex < 0 || hookData.HookTypeIndex > parameters.Bars.Length - 1)
                return false;
            BarNormResult result = parameters.Bars[hookData.HookTypeIndex];
            hookData.BendDiameter = result.BendDiameter;
            hookData.Diameter = result.Diameter;
            hookData.HookBendDiameter = result.HookBendDiameter;
            HookItem startHook = result.StartHook as HookItem;
            hookData.StartHookLength = startHook.GetLengthFactor() * result.Diameter;
            hookData.StartHookAngle = AngleConverter.ToBendAngle(startHook.GetAngle());
            HookItem endHook = result.EndHook as HookItem;
            hookData.EndHookLength = endHook.GetLengthFactor() * result.Diameter;
            hookData.EndHookAngle = AngleConverter.ToBendAngle(endHook.GetAngle());
            return true;
        }

        /// <summary>
        /// Placement counterpart of LoadHookDataFromHookType, with the same index check and the
        /// same factor-times-diameter length.
        /// </summary>
        private bool LoadBarHookFromHookType(ref RebarPlacement placement,
            BarLists.SteelParameters parameters)
        {
            if (placement.HookTypeIndex < 0 || placement.HookTypeIndex > parameters.Bars.Length - 1)
                return false;
            BarNormResult result = parameters.Bars[placement.HookTypeIndex];
            placement.BendDiameter = result.BendDiameter;
            placement.BarDiameter = result.Diameter;
            placement.HookBendDiameter = result.HookBendDiameter;
            HookItem startHook = result.StartHook as HookItem;
            placement.StartHookLength = startHook.GetLengthFactor() * result.Diameter;
            placement.StartHookAngle = AngleConverter.ToBendAngle(startHook.GetAngle());
            HookItem endHook = result.EndHook as HookItem;
            placement.EndHookLength = endHook.GetLengthFactor() * result.Diameter;
            placement.EndHookAngle = AngleConverter.ToBendAngle(endHook.GetAngle());
            return true;
        }

        /// <summary>
        /// Returns the number of bars in the shape at index: 1, 2 and 3 for the single, double and
        /// triple kinds, and 1 for any kind not listed.
        /// </summary>
        private int GetShapeBarCount(
            BeamDesignData.BeamResultSet resultSet,
            int index, out List<int> counts, out List<double> values)
        {
            // Both out lists are assigned on every path, and only the pattern branch replaces
            // them.
            counts = new List<int>();
            values = new List<double>();
            switch (resultSet.Kinds[index])
            {
                case BarKinds.BarKind.Single: return 1;
                case BarKinds.BarKind.Double: return 2;
                case BarKinds.BarKind.Triple: return 3;
                case BarKinds.BarKind.Pattern:
                    // A pattern's bar name is parsed into count and value terms, and the number of
                    // terms is the result. For example, a name that parses into two terms gives 2,
                    // and a name that fails to parse gives 0.
                    if (resultSet.TryParseTerms(resultSet.BarNames[index], out counts, out values))
                        return counts.Count;
                    else return 0;
                default: return 1;
            }
        }

        #endregion
    }
}
