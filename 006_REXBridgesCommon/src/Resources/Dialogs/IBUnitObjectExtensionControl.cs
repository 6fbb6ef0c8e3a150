/*
 * An extension-bound input control that works with units. It reads its value in base, display,
 * interface or text form and sets the value from a base value. It validates its input and reports
 * errors. It also keeps a corrected text and value, which ClearCorrectValues resets.
 */
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs
{
    public interface IBUnitObjectExtensionControl : IUnitObject, IUnitObject2, IUnitObject3, IBExtensionControl
    {
        double GetValueBase();
        double GetValueDisplay();
        double GetValueInterface();
        string GetValueText();
        void SetErrorText(string errorText);
        void SetValueBase(double baseValue);
        bool ValidateControl();  
        string CorrectText { get; }
        double CorrectValue2 { get; }
        void ClearCorrectValues();      
        double ValueBase { get; set; }
        BUnitType UnitType { get; set; }
    }
}
