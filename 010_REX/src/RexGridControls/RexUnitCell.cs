/*
 * A DataGridView cell that stores a double in base units and shows it as text in the cell's unit
 * with a set number of decimal places. SetValue takes strings, which are parsed through a scratch
 * REXEditBox registered with extension.DFM. It also takes numbers, which are checked against the
 * optional bounds and a validation delegate. When editing starts, the grid's edit box is
 * registered with DFM under the cell's own key. The cell subscribes to ControlUnitObjectOk, whose
 * handler copies DFM's base value back into the cell. RegisterUnitObject gives every registration
 * the same unit, decimals, bounds and validation.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using DataGridEditing;
using REX.Common;
using static REX.Common.REXUnits;
using REX.Common.Engine.Controls;

namespace RexGridControls {
    internal class RexUnitCell : DataGridViewTextBoxCell {
        private REXExtension extension;

        private EnumUnits unit;

        /// <summary>
        /// Key of the edit-time registration with DFM; it lasts as long as the cell, is reused
        /// across edits, and is removed before each re-registration.
        /// </summary>
        private string unitObjectKey;

        /// <summary>
        /// True while InitializeEditingControl seeds DFM, so the OK handler does not write back
        /// into Value during setup.
        /// </summary>
        private bool isUpdating;

        private REXEditBox parseEditBox;

        private DataGridREXEditBoxValidation validFunction;

        /// <summary>
        /// The min and max values only take effect when their matching flag is true.
        /// </summary>
        private bool hasMinValue;

        private bool hasMaxValue;

        private double minValue;

        private double maxValue;

        private int decimalPlaces;

        public RexUnitCell(REXExtension extension_, EnumUnits unit_, bool max, double maxVal, bool min, double minVal, DataGridREXEditBoxValidation validFunction, int power) {
            SetDecimalPlaces(power);
            extension = extension_;
            unit = unit_;
            unitObjectKey = Guid.NewGuid().ToString();
            SetHasMinValue(min);
            SetMinValue(minVal);
            SetHasMaxValue(max);
            SetMaxValue(maxVal);
            parseEditBox = new REXEditBox();
            this.validFunction = validFunction;
        }

        public bool GetHasMinValue() {
            return hasMinValue;
        }

        public void SetHasMinValue(bool value) {
            hasMinValue = value;
        }

        public bool GetHasMaxValue() {
            return hasMaxValue;
        }

        public void SetHasMaxValue(bool value) {
            hasMaxValue = value;
        }

        public double GetMinValue() {
            return minValue;
        }

        public void SetMinValue(double value) {
            minValue = value;
        }

        public double GetMaxValue() {
            return maxValue;
        }

        public void SetMaxValue(double value) {
            maxValue = value;
        }

        public int GetDecimalPlaces() {
            return decimalPlaces;
        }

        public void SetDecimalPlaces(int value) {
            decimalPlaces = value;
        }

        /// <summary>
        /// Rebuilds through the constructor, so the clone gets a fresh unit object key and does not
        /// share a DFM registration with this cell.
        /// </summary>
        public override object Clone() {
            return new RexUnitCell(extension, unit, GetHasMaxValue(), GetMaxValue(), GetHasMinValue(), GetMinValue(), validFunction, GetDecimalPlaces());
        }

        public override Type EditType {
            get {
                return typeof(GridCellEditBox);
            }
        }

        public override Type ValueType {
            get {
                return typeof(double);
            }
        }

        public override object DefaultNewRowValue {
            get {
                return null;
            }
        }

        /// <summary>
        /// Returns whether the value was stored; a null or rejected value leaves the cell
        /// unchanged. Example: with the min flag set and a min of 0, the number -3 fails the bound
        /// check and false is returned.
        /// </summary>
        protected override bool SetValue(int rowIndex, object value) {
            object newValue = value;
            if (value != null) {
                bool accepted = false;
                if (value is string) {
                    // An empty key makes RegisterUnitObject generate a new one, so each parse uses
                    // a temporary registration apart from the editing key; it is removed whether
                    // or not parsing succeeded.
                    string key = "";
                    RegisterUnitObject(parseEditBox, ref key);
                    parseEditBox.SetValue(value.ToString());
                    if (parseEditBox.GetState() == EControlState.STATE_VALID) {
                        newValue = extension.DFM.GetDataBase(key);
                        accepted = true;
                    }

                    extension.DFM.RemoveUnitObject(key);
                } else {
                    // Any conversion failure, such as an object that is not numeric, is caught and
                    // counts as a rejection.
                    try {
                        double number = Convert.ToDouble(value);
                        if (!(GetHasMinValue() && number < GetMinValue()) && !(GetHasMaxValue() && number > GetMaxValue()) && (validFunction == null || validFunction(number, base.RowIndex, base.ColumnIndex, base.DataGridView))) {
                            newValue = number;
                            accepted = true;
                        }
                    } catch {
                    }
                }

                if (accepted) {
                    base.SetValue(rowIndex, newValue);
                }

                return accepted;
            }

            return false;
        }

        public override Type FormattedValueType {
            get {
                return typeof(string);
            }
        }

        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context) {
            if (value == null) {
                return "";
            }

            // The stored base-unit value is converted into the cell's unit at the configured
            // decimal places.
            return extension.Units.DisplayTextFromBase((double)value, unit, GetDecimalPlaces(), Unit: true);
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle) {
            GridCellEditBox editBox = (GridCellEditBox)(object)base.DataGridView.EditingControl;
            // The discarded cast throws InvalidCastException unless the owning column is a
            // DataGridViewREXEditBoxColumn.
            _ = (DataGridViewREXEditBoxColumn)(object)base.OwningColumn;
            // Unsubscribing first keeps repeated edits of this cell from attaching the handler
            // more than once.
            extension.DFM.ControlUnitObjectOk -= OnControlUnitObjectOk;
            extension.DFM.ControlUnitObjectOk += OnControlUnitObjectOk;
            extension.DFM.RemoveUnitObject(unitObjectKey);
            isUpdating = true;
            RegisterUnitObject(editBox, ref unitObjectKey);
            // An empty cell seeds the editor with 0.0.
            double dataValue = ((base.Value != null) ? ((double)base.Value) : 0.0);
            extension.DFM.SetDataBase(unitObjectKey, dataValue);
            isUpdating = false;
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
        }

        private void RegisterUnitObject(REXEditBox editBox, ref string key) {
            if (key == "") {
                key = Guid.NewGuid().ToString();
            }

            extension.DFM.AddUnitObject(editBox, key, unit, GetDecimalPlaces());
            if (GetHasMinValue()) {
                extension.DFM.SetBaseMinValue(key, CheckVal: true, GetMinValue());
            }

            if (GetHasMaxValue()) {
                extension.DFM.SetBaseMaxValue(key, CheckVal: true, GetMaxValue());
            }

            extension.DFM.SetUserValidFunction(key, ValidateUserValue);
        }

        private void OnControlUnitObjectOk(IUnitObject unitObject) {
            // The handler stays subscribed after editing ends, and the IsInEditMode check keeps it
            // from changing the value outside an edit. It reads by the cell's own key, whichever
            // unit object raised the event.
            if (!isUpdating && base.IsInEditMode) {
                base.Value = extension.DFM.GetDataBase(unitObjectKey);
            }
        }

        /// <summary>
        /// Adapts DFM's validation callback to the cell's delegate by passing this cell's row,
        /// column and grid; with no delegate every value passes.
        /// </summary>
        private bool ValidateUserValue(double value, IUnitObject unitObject) {
            if (validFunction != null) {
                return validFunction(value, base.RowIndex, base.ColumnIndex, base.DataGridView);
            }

            return true;
        }
    }
}
