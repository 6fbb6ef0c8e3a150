/*
 * Holds the settings for one report column: its index, header text, lookup kind, unit, power,
 * lower and upper bounds, and width. Both constructors fill every field through the setters, and
 * the get/set pairs read and write one field each without checking the value, so callers may
 * change any setting after construction.
 */
using App.Lookups;
using static REX.Common.REXUnits;

namespace ReportColumns
{
    class ColumnDefinition
    {
        private int index;
        private string headerName;
        private LookupKind columnType;
        private EnumUnits unit;
        private int power;
        private double minValue;
        private double maxValue;
        private int width;

        /// <summary>
        /// The defaults are index 0, empty header, power 1, width 80 and both bounds 0.0, so the
        /// range stays a single point until the bounds are set. Each setter touches only its own
        /// field, so the call order does not change the result.
        /// </summary>
        internal ColumnDefinition()
        {
            this.SetIndex(0);
            this.SetHeaderName(string.Empty);
            this.SetUnit(EnumUnits.Cost_CostCurr);
            this.SetPower(1);
            this.SetMinValue(0.0);
            this.SetMaxValue(0.0);
            this.SetColumnType(LookupKind.Default2);
            this.SetWidth(80);
        }

        /// <summary>
        /// Arguments are stored exactly as given. A minVal above maxVal, a null header or a zero
        /// width is kept as is.
        /// </summary>
        internal ColumnDefinition(int index, string headerName, LookupKind colType, EnumUnits unit, int power, double minVal, double maxVal, int width)
        {
            this.SetIndex(index);
            this.SetHeaderName(headerName);
            this.SetColumnType(colType);
            this.SetUnit(unit);
            this.SetPower(power);
            this.SetMinValue(minVal);
            this.SetMaxValue(maxVal);
            this.SetWidth(width);
        }

        internal int GetIndex()
        {
            return this.index;
        }

        internal void SetIndex(int value)
        {
            this.index = value;
        }

        internal string GetHeaderName()
        {
            return this.headerName;
        }

        internal void SetHeaderName(string value)
        {
            this.headerName = value;
        }

        internal LookupKind GetColumnType()
        {
            return this.columnType;
        }

        internal void SetColumnType(LookupKind value)
        {
            this.columnType = value;
        }

        internal EnumUnits GetUnit()
        {
            return this.unit;
        }

        internal void SetUnit(EnumUnits value)
        {
            this.unit = value;
        }

        internal int GetPower()
        {
            return this.power;
        }

        internal void SetPower(int value)
        {
            this.power = value;
        }

        internal double GetMinValue()
        {
            return this.minValue;
        }

        /// <summary>
        /// The lower and upper bounds are set on their own, so neither setter enforces an order
        /// between them.
        /// </summary>
        internal void SetMinValue(double value)
        {
            this.minValue = value;
        }

        internal double GetMaxValue()
        {
            return this.maxValue;
        }

        internal void SetMaxValue(double value)
        {
            this.maxValue = value;
        }

        internal int GetWidth()
        {
            return this.width;
        }

        /// <summary>
        /// Zero and negative widths are stored unchanged.
        /// </summary>
        internal void SetWidth(int value)
        {
            this.width = value;
        }
    }
}
