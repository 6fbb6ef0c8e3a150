/*
 * Looks up a rebar bar type for a given bar size and steel grade through the REX family converter,
 * then copies its diameter, bend diameters, grade and hook lengths into the bar record passed by
 * reference. The description's Steel and BarSize are overwritten before the lookup, so the caller
 * sees the new values afterwards. When no family is found, it returns false and leaves the record
 * unchanged.
 */
using System;
using System.Windows.Forms;
using Autodesk.Revit.UI;
using REX.Common;

using FootingReinforcement;
namespace FootingSpreadRebar
{
    partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        private bool ApplyRebarBarType(REX.ContentGenerator.Converters.REXFamilyConverter rexFamilyConverter, REX.ContentGenerator.Families.REXRebarBarTypeDescription rexStirrupBarTypeDesc, ref HookParametersRecord currentBar, string sBarSize, string sGrade)
        {
            rexStirrupBarTypeDesc.Steel = sGrade;
            rexStirrupBarTypeDesc.BarSize = sBarSize;
            var elementumType = rexFamilyConverter.GetFamily(rexStirrupBarTypeDesc, REX.ContentGenerator.Families.EElementType.ETRebar, REX.ContentGenerator.Families.EMaterial.EMConcrete, REX.ContentGenerator.Families.ECategoryType.ECTRebar);
            if (elementumType != null)
            {
                var stirrupBarType = elementumType as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                // The bend and hook bend diameters are taken from the stirrup parameters of the
                // bar type.
                currentBar.Diameter = stirrupBarType.Parameters.BarDiameter;
                currentBar.BendDiameter = stirrupBarType.Parameters.StirrupBendDiamBar;
                currentBar.HookBendDiameter = stirrupBarType.Parameters.StirrupBendDiamHook;
                currentBar.Grade = sGrade;
                // The hook length depends on the absolute angle, so -135 and 135 both take
                // Angle135. Any angle other than 90, 135 or 180, including 0, gives a length of
                // 0.0.
                switch (Math.Abs(currentBar.StartHookAngle))
                {
                    case 90:
                        currentBar.StartHookLength = stirrupBarType.Parameters.StirrupHook.Angle90;
                        break;
                    case 135:
                        currentBar.StartHookLength = stirrupBarType.Parameters.StirrupHook.Angle135;
                        break;
                    case 180:
                        currentBar.StartHookLength = stirrupBarType.Parameters.StirrupHook.Angle180;
                        break;
                    default:
                        currentBar.StartHookLength = 0.0;
                        break;
                }
                // The end hook follows the same rule as the start hook but is chosen separately,
                // so the two ends can have different lengths.
                switch (Math.Abs(currentBar.EndHookAngle))
                {
                    case 90:
                        currentBar.EndHookLength = stirrupBarType.Parameters.StirrupHook.Angle90;
                        break;
                    case 135:
                        currentBar.EndHookLength = stirrupBarType.Parameters.StirrupHook.Angle135;
                        break;
                    case 180:
                        currentBar.EndHookLength = stirrupBarType.Parameters.StirrupHook.Angle180;
                        break;
                    default:
                        currentBar.EndHookLength = 0.0;
                        break;
                }
                return true;
            }
            else
                return false;
        }
    }
}
