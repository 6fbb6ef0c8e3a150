using System;
using System.Collections.Generic;
using Autodesk.REX.Common;

namespace Rcad.Common
{
    /// <summary>
    /// One record of the bar database of the detailing host: steel grade and diameter with the
    /// diameter label, the unit mass, the bending-former diameters and the hook lengths. Held in
    /// arrays and filled field by field, so it is a value type.
    /// </summary>
    public struct RCAD_DB_Bar
    {
        public string Steel;
        public double Diameter;
        public string DiameterLabel;
        public double Mass;
        public double BarBendFormerDiam;
        public double StirrupBendFormerDiam;
        public double HookBendFormerDiam;
        public double BarHookLen90;
        public double BarHookLen135;
        public double BarHookLen180;
    }
}

namespace Rcad.Common.Reinforcement
{
    /// <summary>
    /// One zone of a linear bar distribution: number of bars, spacing, the offsets at its start
    /// and end and the position where the zone ends, measured along the distribution.
    /// </summary>
    public struct RCADDistrZone
    {
        public int nBar;
        public double dSpace;
        public double dOffsetBeg;
        public double dOffsetEnd;
        public double dEnd;
    }
}

namespace REX.Drawing
{
    /// <summary>
    /// What the drawing of one element shows: its name, quantity and position label, whether the
    /// element is added to the drawing, whether the reinforcement and the pulled bars are drawn,
    /// the axis names and whether the user places the views.
    /// </summary>
    public class RCADDrawingData
    {
        public string ElementName = "";
        public int ElementQuantity = 1;
        public string Position = "";
        public bool AddElem = true;
        public bool DrawReinforcement = true;
        public bool DrawPulledBars = true;
        public string AxisHorizontal = "";
        public string AxisVertical = "";
        public bool UserPositioning = true;
        public string SOLRADEXType = "";
        public string SOLRADEXTemplate = "";
        public string SOLRADEXVersion = "";

        /// <summary>
        /// Takes the values that the extension's context carries among its references (under the
        /// names of the fields above); the fields not present keep their values.
        /// </summary>
        public void Read(ref REXContext context)
        {
            if (context == null || context.Extension == null) return;
            Dictionary<string, object> refs = context.Extension.References;
            if (refs == null) return;
            object value;
            if (refs.TryGetValue("ElementName", out value) && value != null) ElementName = value.ToString();
            if (refs.TryGetValue("ElementQuantity", out value) && value != null) ElementQuantity = Convert.ToInt32(value);
            if (refs.TryGetValue("Position", out value) && value != null) Position = value.ToString();
            if (refs.TryGetValue("AddElem", out value) && value != null) AddElem = Convert.ToBoolean(value);
            if (refs.TryGetValue("DrawReinforcement", out value) && value != null) DrawReinforcement = Convert.ToBoolean(value);
            if (refs.TryGetValue("DrawPulledBars", out value) && value != null) DrawPulledBars = Convert.ToBoolean(value);
            if (refs.TryGetValue("AxisHorizontal", out value) && value != null) AxisHorizontal = value.ToString();
            if (refs.TryGetValue("AxisVertical", out value) && value != null) AxisVertical = value.ToString();
            if (refs.TryGetValue("UserPositioning", out value) && value != null) UserPositioning = Convert.ToBoolean(value);
            if (refs.TryGetValue("SOLRADEXType", out value) && value != null) SOLRADEXType = value.ToString();
            if (refs.TryGetValue("SOLRADEXTemplate", out value) && value != null) SOLRADEXTemplate = value.ToString();
            if (refs.TryGetValue("SOLRADEXVersion", out value) && value != null) SOLRADEXVersion = value.ToString();
        }
    }
}
