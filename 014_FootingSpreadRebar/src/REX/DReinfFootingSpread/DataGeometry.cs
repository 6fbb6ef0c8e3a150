using System;

namespace REX.DReinfFootingSpread
{
    /// <summary>
    /// Geometry of the spread footing and of the column standing on it, in model length units.
    /// B_* are widths along the Y axis, L_* lengths along the X axis; Xt/Yt place the column from
    /// the footing edge, Xc/Yc from the opposite edge.
    /// </summary>
    public class DataGeometry
    {
        public TypeFooting typeFooting;
        public TypeColumn typeColumn;

        // footing
        public double B_Bottom;
        public double L_Bottom;
        public double B_Top;
        public double L_Top;
        public double H;
        public double Hadd;
        public double HTrap;
        public double HaddTrap;

        // column
        public double B_Column;
        public double L_Column;
        public double Rad;
        public double Ang;
        public double Hs;
        public double Xt;
        public double Yt;
        public double Xc;
        public double Yc;
        public bool DrawSteelColumn;
        public string SteelSection;

        // placement
        public double BottomLevel;
        public double[] BottomRefPt;
        public string AxisX;
        public string AxisY;
        public int NumberOfElements = 1;
        public double Htc;

        // section outlines read from the host (x y z triples)
        public double[] secionBot;
        public double[] secionTop;
        public double[] secionColumn;

        public DataGeometry()
        {
            SetDefault();
        }

        /// <summary>
        /// As SetDefault(); but a footing that the detailing host draws from nothing (its geometry is
        /// entered on the geometry page) starts as a rectangular footing under a rectangular column at
        /// its centre, as the column module starts its column: 0.4 m square (16 in), on a 2 m square
        /// footing 0.6 m high (72 in, 24 in).
        /// </summary>
        public void SetDefault(Autodesk.REX.Common.REXInterfaceType product, Autodesk.REX.Common.REXUnitsSystemType unitsSystem)
        {
            SetDefault();
            if (product != Autodesk.REX.Common.REXInterfaceType.SOLRADEX) return;
            bool metric = unitsSystem == Autodesk.REX.Common.REXUnitsSystemType.Metric;
            typeFooting = TypeFooting.RECTANGLE;
            typeColumn = TypeColumn.RECTANGLE;
            L_Bottom = B_Bottom = metric ? 2.0 : 1.8288;
            H = Hadd = metric ? 0.6 : 0.6096;
            L_Column = B_Column = L_Top = B_Top = metric ? 0.4 : 0.4064;
            Rad = 0.5 * L_Column;
            Xt = 0.5 * (L_Bottom - L_Column);
            Yt = 0.5 * (B_Bottom - B_Column);
        }

        /// <summary>
        /// Resets every value: no shapes, zero sizes, no steel column, empty axes.
        /// </summary>
        public void SetDefault()
        {
            typeFooting = TypeFooting.NULL;
            typeColumn = TypeColumn.NULL;
            B_Bottom = L_Bottom = B_Top = L_Top = 0;
            H = Hadd = HTrap = HaddTrap = 0;
            B_Column = L_Column = Rad = Ang = Hs = 0;
            Xt = Yt = Xc = Yc = 0;
            DrawSteelColumn = false;
            SteelSection = "";
            BottomLevel = 0;
            BottomRefPt = new double[3];
            AxisX = "";
            AxisY = "";
            NumberOfElements = 1;
            Htc = 0;
            secionBot = secionTop = secionColumn = null;
        }

        /// <summary>
        /// True when the footing has a shape and a positive size and height.
        /// </summary>
        public bool IsValid()
        {
            if (typeFooting == TypeFooting.NULL) return false;
            if (B_Bottom <= 0 || L_Bottom <= 0) return false;
            return (typeFooting == TypeFooting.TRAPEZOID ? HTrap : H) > 0;
        }
    }
}
