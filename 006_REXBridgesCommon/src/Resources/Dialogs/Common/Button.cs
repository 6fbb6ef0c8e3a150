/*
 * Defines WinForms controls for bridge dialogs: thin Button and CheckBox subclasses, a unit-aware
 * combo box, and a value-wrapping item struct. BComboBox finds its BExtension through its parent
 * chain and registers with the extension's DFM through UpdateDFM. It then reads or writes numeric
 * values through that DFM in base, display or interface form. When items refresh, their texts are
 * reformatted through the extension's units bridge. Each non-empty text that passes ValidateValue
 * is saved as CorrectText and CorrectValue2, and Enter, Escape and lost focus run validation that
 * can replace the text or reset the control.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    #region Classes

    #region BButton

    /// <summary>
    /// <i><b>B</b>ridge <b>Button</b> - Inherits standard <see cref="System.Windows.Forms.Button"/> with additional properties.</i>
    /// </summary>
    public class BButton : Button
    {
        public BButton() : base() { }
    }
    #endregion

    #region BCheckBox

    /// <summary>
    /// <b><i>B</i></b><i>ridge </i><b><i>C</i></b><i>heck</i><b><i>B</i></b><i>ox</i> 
    /// - Inherits standard <see cref="System.Windows.Forms.CheckBox"/> with additional properties.
    /// </summary>
    public class BCheckBox : CheckBox
    {
        public BCheckBox() : base() { }
    }
    #endregion

    #region BComboBox

    /// <summary>
    /// <i><b>B</b>ridge <b>Combo</b> Box</i>
    /// - Inherits <see cref="REXComboBox"/> with additional properties.
    /// </summary>
    public class BComboBox : REXComboBox, IUnitObject, IUnitObject2, IUnitObject3, REX.Bridges.Common.Extension.IBExtensionChildObject, REX.Bridges.Common.Extension.IBExtensionObject, IBExtensionControl, IBUnitObjectExtensionControl
    {
        #region Instances

        // Instances

        private static readonly Padding defaultMargin;
        /// <summary>
        /// These defaults are read once by the static constructor from BDefaultValue and returned
        /// by the Default* overrides, so every instance shares them.
        /// </summary>
        private static readonly Size defaultMaximumSize;
        private static readonly Size defaultMinimumSize;
        private static readonly Padding defaultPadding;
        private static readonly Size defaultSize;
        /// <summary>
        /// Cached display definition, filled lazily by the UnitsDefinition getter from the
        /// extension's units bridge while it is null.
        /// </summary>
        private REX.Common.REXDFM.DisplayDefinition unitsDefinition;
        private int updateCount;
        private bool looseFocusOnEnter;
        /// <summary>
        /// Last number parsed from accepted text in OnTextChanged, in display units; it is zero
        /// until then and after ClearCorrectValues.
        /// </summary>
        private double correctValue2;
        /// <summary>
        /// Backing field of Extension; while it is null, the getter searches the parent chain for
        /// an extension.
        /// </summary>
        private REX.Bridges.Common.Extension.BExtension extension;
        private REX.Bridges.Common.Geometry.BUnitType unitType = REX.Bridges.Common.Geometry.BUnitType.Length;
        private bool validateOnLostFocus = true;
        /// <summary>
        /// Last formatted accepted text; starts at the BDefaultValue default and returns to it in
        /// ClearCorrectValues.
        /// </summary>
        private string correctText = BDefaultValue.Forms.BUnitObjectExtensionControl.CorrectText;
        #endregion

        #region Constructors

        public BComboBox()
            : base()
        {
            // Owner-draw mode makes WinForms raise OnDrawItem for each item, which this class
            // overrides.
            DrawMode = DrawMode.OwnerDrawFixed;
            ListValidation = true;
        }
        static BComboBox()
        {
            defaultMargin = BDefaultValue.Forms.BComboBox.BMargin;
            defaultMaximumSize = BDefaultValue.Forms.BComboBox.BMaximumSize;
            defaultMinimumSize = BDefaultValue.Forms.BComboBox.BMinimumSize;
            defaultPadding = BDefaultValue.Forms.BComboBox.BPadding;
            defaultSize = BDefaultValue.Forms.BComboBox.BSize;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Maps the row of a grid alignment: top alignments give Far, middle ones Center, bottom
        /// ones Near, and any other value falls back to Center.
        /// </summary>
        protected static StringAlignment AsVerticalAlignment(DataGridViewContentAlignment contentAlignment)
        {
            switch (contentAlignment)
            {
                case DataGridViewContentAlignment.TopLeft:
                case DataGridViewContentAlignment.TopCenter:
                case DataGridViewContentAlignment.TopRight:
                    return StringAlignment.Far;
                case DataGridViewContentAlignment.MiddleLeft:
                case DataGridViewContentAlignment.MiddleCenter:
                case DataGridViewContentAlignment.MiddleRight:
                    return StringAlignment.Center;
                case DataGridViewContentAlignment.BottomLeft:
                case DataGridViewContentAlignment.BottomCenter:
                case DataGridViewContentAlignment.BottomRight:
                    return StringAlignment.Near;
                default:
                    return StringAlignment.Center;
            }
        }

        /// <summary>
        /// Maps the column of a grid alignment: center alignments give Center, left ones Near,
        /// right ones Far, and any other value falls back to Near.
        /// </summary>
        protected static StringAlignment AsHorizontalAlignment(DataGridViewContentAlignment contentAlignment)
        {
            switch (contentAlignment)
            {
                case DataGridViewContentAlignment.TopCenter:
                case DataGridViewContentAlignment.MiddleCenter:
                case DataGridViewContentAlignment.BottomCenter:
                    return StringAlignment.Center;
                case DataGridViewContentAlignment.TopLeft:
                case DataGridViewContentAlignment.MiddleLeft:
                case DataGridViewContentAlignment.BottomLeft:
                    return StringAlignment.Near;
                case DataGridViewContentAlignment.TopRight:
                case DataGridViewContentAlignment.MiddleRight:
                case DataGridViewContentAlignment.BottomRight:
                    return StringAlignment.Far;
                default:
                    return StringAlignment.Near;
            }
        }

        /// <summary>
        /// Removes or adds this <see cref="IBUnitObjectExtensionControl"/> from DFM of <see cref="IBUnitObjectExtensionControl.Extension"/>.
        /// </summary>
        /// <param name="remove">Should be removed? - Otherwise added.</param>
        public virtual void UpdateDFM(bool remove)
        {
            if (Extension == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.Extension);
            }
            // Adding needs UnitsDefinition, which the getter can derive lazily from the extension
            // and UnitType; removing skips that check and needs only the extension.
            if (!remove)
            {
                if (UnitsDefinition == null)
                {
                    BException.ThrowArgumentNullException("UnitsDefinition");
                }
                Extension.DFM.AddDisplayUnitObject(this, UnitsDefinition);
            }
            else
            {
                Extension.DFM.RemoveUnitObject(this);
            }
        }
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            try
            {
                // Exceptions thrown while the base class draws an item are caught and dropped, so
                // they do not leave the draw handler.
                base.OnDrawItem(e);
            }
            catch (Exception)
            {

            }
        }
        
        /// <summary>
        /// The base refresh runs first, then every item's text is rewritten with unit formatting.
        /// </summary>
        protected override void RefreshItems()
        {
            base.RefreshItems();
            RefreshItemsCore();
        }
        protected virtual void OnExtensionChanged()
        {
        }
        protected virtual void RefreshItemsCore()
        {
            if (Items != null)
            {
                var texts = new List<string>();
                string currentText = Text;

                bool useDisplayMemeber = !string.IsNullOrEmpty(DisplayMember);

                foreach (var item in Items)
                {
                    // A numeric item starts with its own number. When DisplayMember names a
                    // property found on the item, that property's value replaces both the text and
                    // the number.
                    double? value = item.IsDouble() ? new double?(item.AsDouble()) : null;

                    string text = item.ToString();
                    if (useDisplayMemeber)
                    {
                        var property = System.ComponentModel.TypeDescriptor.GetProperties(item)[DisplayMember];
                        if (property != null)
                        {
                            object dataValue = property.GetValue(item);
                            text = dataValue is string ? (string)dataValue : dataValue.ToString();

                            value = dataValue.IsDouble() ? new double?(dataValue.AsDouble()) : null;
                        }
                    }

                    // Numbers are converted with AsDisplay for UnitType before formatting. For
                    // example, an item holding 2.0 becomes ValueFormat(AsDisplay(2.0, UnitType)).
                    // Non-numeric items have their text formatted instead.
                    if (value.HasValue)
                    {
                        double valueDisplay = Extension.UnitsBridge.AsDisplay(value.Value, UnitType);
                        text = ValueFormat(valueDisplay);
                    }
                    else
                    {
                        text = ValueFormat(text);
                    }

                    texts.Add(text);
                }

                // Restores the text captured before the loop once the item list is rebuilt, so that
                // the rebuild does not change what the user sees in the edit field.
                SetItemsCore(texts);
                Text = currentText;
            }
        }
        #endregion

        #region Properties
        [TypeConverter(typeof(ExpandableObjectConverter))]
        public virtual REX.Common.REXDFM.DisplayDefinition UnitsDefinition
        {
            get
            {
                // The definition is computed only when none is cached and an extension is
                // available; otherwise the cached value, possibly null, is returned.
                if (unitsDefinition == null && Extension != null)
                {
                    unitsDefinition = Extension.UnitsBridge.GetDisplayDefinition(UnitType);
                }
                return unitsDefinition;
            }
            set
            {
                // Assigning null over a set definition clears it, so the next get rebuilds it from
                // the extension. Assigning an equal definition keeps the existing instance.
                if (unitsDefinition == null || !unitsDefinition.Equals(value))
                {
                    unitsDefinition = value;
                }
            }
        }
        public virtual REX.Bridges.Common.Geometry.BUnitType UnitType
        {
            get { return unitType; }
            set
            {
                // Only the field changes; a cached unitsDefinition is left as it is.
                if (unitType != value)
                {
                    unitType = value;
                }
            }
        }

        #endregion

        #region Override Properties

        /// <summary>
        /// These overrides return the shared static defaults, which WinForms uses for the control's
        /// initial margin, sizes and padding.
        /// </summary>
        protected override Padding DefaultMargin
        {
            get { return defaultMargin; }
        }

        protected override Size DefaultMaximumSize
        {
            get { return defaultMaximumSize; }
        }

        protected override Size DefaultMinimumSize
        {
            get { return defaultMinimumSize; }
        }

        protected override Padding DefaultPadding
        {
            get { return defaultPadding; }
        }

        protected override Size DefaultSize
        {
            get { return defaultSize; }
        }
        #endregion

        #region IBExtensionControl Members
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual REX.Bridges.Common.Extension.BExtension Extension
        {
            get
            {
                // The extension is looked up only when none is set and a parent extension object
                // exists. Assigning through the property raises OnExtensionChanged for the value
                // found.
                if (extension == null && ExtensionParentObject != null)
                {
                    Extension = BExtensionControl.FindExtension(this);
                }
                return extension;
            }
            set
            {
                // OnExtensionChanged fires only on an actual change, including a change to null.
                if (extension != value)
                {
                    extension = value;
                    OnExtensionChanged();
                }
            }
        }
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual REX.Bridges.Common.Extension.IBExtensionObject ExtensionParentObject
        {
            // Recomputed on every access by searching the control's parents; the result is not
            // cached.
            get { return BExtensionControl.FindExtensionParentObject(this); }
        }
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual REX.Common.REXApplication ThisApplication
        {
            get
            {
                return Extension.ThisApplication;
            }
        }
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Autodesk.REX.Common.REXContext ThisContext
        {
            get { return Extension.ThisContext; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual REX.Common.REXExtension ThisExtension
        {
            get
            {
                // Returns the same object as Extension, typed as the base REXExtension.
                return Extension;
            }
        }
        #endregion

        #region IBUnitObjectExternalControl Members

        protected virtual int UpdateCountCore
        {
            get { return updateCount; }
            set { updateCount = value; }
        }

        public virtual double GetValueBase()
        {
            // Each of these getters reads this control's value from the extension's DFM in the
            // matching form; the control itself keeps no copy.
            var value = Extension.DFM.GetDataBase(this);
            return value;
        }
        public virtual double GetValueDisplay()
        {
            var value = Extension.DFM.GetDataDisplay(this);
            return value;
        }
        public virtual double GetValueInterface()
        {
            var value = Extension.DFM.GetDataInterface(this);
            return value;
        }

        public virtual string GetValueText()
        {
            string value = Extension.DFM.GetDataText(this);
            return value;
        }

        double IUnitObject.GetValue()
        {
            double value = GetValue();
            return value;
        }

        public virtual void SetErrorText(string errorText)
        {
            BExtensionControl.SetErrorText(this, this, errorText);
        }
        public virtual bool ValidateControl()
        {
            // Returns the base class's validation result for the current Text.
            bool valid = base.ValidateControl(Text);
            return valid;
        }

        public virtual void SetUserValidation(UserValidation userValidation)
        {
            base.SetUserValidation(userValidation);
        }
        /// <summary>
        /// The explicit interface member forwards to the virtual method, so subclass overrides also
        /// apply to calls made through IUnitObject.
        /// </summary>
        void IUnitObject.SetUserValidation(UserValidation userValidation)
        {
            SetUserValidation(userValidation);
        }
        public virtual void SetValueBase(double value)
        {
            Extension.DFM.SetDataBase(this, value);
            double valueGet = Extension.DFM.GetDataBase(this);
            Extension.DFM.SetDataBase(this, value);
            valueGet = Extension.DFM.GetDataBase(this);
        }
        #endregion

        #region IBUnitObjectExtensionControl Members

        /// <summary>
        /// Gets or sets the numerical value specified in the <see cref="System.Windows.Forms.TextBox.Text"/>
        /// property in base SI units.
        /// </summary>
        public double ValueBase
        {
            get
            {
                return GetValueBase();
            }
            set
            {
                SetValueBase(value);
            }
        }
        #endregion
        public virtual void ValidateControl2(bool setCorrectValue)
        {
            // The validation result is not used here. With setCorrectValue, the text is replaced
            // by CorrectValue when that is non-empty, otherwise the control is reset. Escape
            // passes false; Enter and lost focus pass true.
            base.ValidateControl(Text);
            if (setCorrectValue)
            {
                if (!string.IsNullOrEmpty(CorrectValue))
                {
                    SetValue(CorrectValue);
                }
                else
                {
                    Reset();
                }
            }
        }

        public virtual bool ValidateOnLostFocus
        {
            get
            {
                return validateOnLostFocus;
            }
            set
            {
                validateOnLostFocus = value;
            }
        }
        protected override void OnLostFocus(EventArgs e)
        {
            // Validation runs before base.OnLostFocus, so LostFocus handlers see the text after
            // any correction.
            if (ValidateOnLostFocus)
            {
                ValidateControl2(true);
            }

            base.OnLostFocus(e);

            
        }

        protected bool SelectNextControlCore(bool forward, bool tabStopOnly, bool nested, bool wrap)
        {

            // Climbs from this control to the first ancestor that has a next control after this
            // one in the given direction, stopping at the top-level parent; that ancestor then
            // moves focus. Example: if this is the last control in a panel, the panel returns null
            // and the search moves up to the panel's parent.
            Control parent = this;

            while (parent.Parent != null 
                   && parent.GetNextControl(this, forward) == null)
            {
                parent = parent.Parent;
            }
            
            return parent.SelectNextControl(this, forward, tabStopOnly, nested, wrap);
        }
        protected override bool ProcessDialogKey(Keys keyData)
		{

            // Return and Escape are handled here only when LooseFocusOnEnter is set; returning
            // true stops further processing of the key.
            if (LooseFocusOnEnter)
            {
                if (keyData == Keys.Return)
                {

                    // Enter validates and may restore the correct value, then moves focus forward
                    // to the next tab stop, wrapping at the end.
                    ValidateControl2(true);

                    SelectNextControlCore(true, true, true, true);

                    return true;
                }

                if (keyData == Keys.Escape)
                {
                    // Escape validates without replacing the text and selects all of it, so the
                    // control keeps focus.
                    ValidateControl2(false);

                    SelectAll();

                    return true;
                }
            }

            return base.ProcessDialogKey(keyData);
		}

        [DefaultValue(false)]
        public virtual bool LooseFocusOnEnter
        {
            get { return looseFocusOnEnter; }
            set { looseFocusOnEnter = value; }
        }

        public virtual double ValueParseObject(object value)
        {
            double valueParse = 0;

            string text = value.AsString();
            // Strings are parsed as given. Other numeric values are first formatted with
            // ValueFormat so they pass through the same text parser; for example, a double 2.5
            // becomes ValueFormat(2.5) and that text is parsed. Non-numeric objects are parsed
            // from AsString.
            if (!(value is string) && value.IsDouble())
            {
                double valueTemp = value.AsDouble();
                text = ValueFormat(valueTemp);
            }

            valueParse = ValueParse(text);

            return valueParse;
        }

        public virtual string CorrectText
        {
            get { return correctText; }
        }

        public virtual double CorrectValue2
        {
            get
            {
                return correctValue2;
            }
        }

        public virtual double CorrectValue2Base
        {
            get
            {
                // Converts the last accepted display value to base units for the current UnitType.
                double val = Extension.UnitsBridge.FromDisplay(CorrectValue2, UnitType);
                return val;
            }
        }
        public virtual void ClearCorrectValues()
        {
            correctText = BDefaultValue.Forms.BUnitObjectExtensionControl.CorrectText;
            correctValue2 = 0;
        }
        protected override void OnTextChanged(EventArgs e)
        {

            // Only non-empty text that ValidateValue accepts updates the saved values, so invalid
            // typing keeps the last good text and number. The update happens before TextChanged
            // handlers run.
            if (!string.IsNullOrEmpty(Text) 
                && ValidateValue(Text))
            {
                correctText = ValueFormat(Text);
                correctValue2 = ValueParse(Text);
            }
            
            base.OnTextChanged(e);
        }

        #region IUnitObject2 Members


        public virtual void SetEnumUnits(REX.Common.REXUnits.EnumUnits enumUnits)
        {
            // Replaces UnitsDefinition with a new definition built from the extension's units and
            // the given unit.
            UnitsDefinition = new REX.Common.REXDFM.DisplayDefinition(Extension.Units, enumUnits, 1);
        }

        #endregion

        protected override void CreateHandle()
        {
            try
            {
                // An exception from base handle creation is caught and not passed on to the
                // caller.
                base.CreateHandle();
            }
            catch (Exception err)
            {
                err.GetType();
            }
            
        }
    }
    #endregion

    #region BComboBoxItem

    /// <summary>
    /// <i><b>B</b>ridge <b>Combo</b> Box <b>Item</b></i>
    /// - Class containing item value and name
    /// </summary>
    public struct BComboBoxItem : IBComboBoxItem, IBEditBoxItem
    {
        #region Instances

        /// <summary>
        /// Object Value.
        /// </summary>
        private object value;
        #endregion

        /// <summary>
        /// As a struct, default(BComboBoxItem) holds a null value.
        /// </summary>
        public BComboBoxItem(object value)
        {
            this.value = value;
        }

        #region Properties
        /// <summary>
        /// Gets <see cref="object"/> Value.
        /// </summary>
        public object Value
        {
            get { return value; }
        }
        /// <summary>
        /// Of the two item interfaces, only reading Value is supported. Every other member here
        /// throws NotSupportedException, except Refresh, which does nothing.
        /// </summary>
        event EventHandler IBEditBoxItem.ErrorTextChanged
        {
            add { throw new NotSupportedException(); }
            remove { throw new NotSupportedException(); }
        }
        string IBEditBoxItem.ErrorText
        {
            get { throw new NotSupportedException(); }
        }

        UserValidation IBEditBoxItem.UserValidation
        {
            get { throw new NotSupportedException(); }
        }

        object IBEditBoxItem.Value
        {
            get
            {
                return this.Value;
            }
            // The value is fixed at construction; setting it through IBEditBoxItem throws.
            set
            {
                throw new NotSupportedException();
            }
        }
        void IBEditBoxItem.Refresh()
        {
        }

        object IBComboBoxItem.DataSource
        {
            get { throw new NotSupportedException(); }
        }

        int IBComboBoxItem.SelectedIndex
        {
            get
            {
                throw new NotSupportedException();
            }
            set
            {
                throw new NotSupportedException();
            }
        }

        void IBComboBoxItem.Preset(object dataSource, int selectedIndex)
        {
            throw new NotSupportedException();
        }
        #endregion
    }
    #endregion
    #endregion

}
