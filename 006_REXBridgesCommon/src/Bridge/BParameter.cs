/*
 * Holds one numeric or text parameter of a bridge element, typed by a unit marker T that selects
 * its comparer, display units and formatting. Assignments to Value or TextValue run inside the
 * extension's transaction: each change is logged, the prior value is kept as an undo value and the
 * change is checked by the registered validation functions. OnTransactionEnded then either
 * restores the undo value on cancel or clears it and raises TransactionEnded. Validators record
 * messages through AddErrorText, which feeds ErrorText and its change event. The nested edit-box
 * and combo-box items keep a copy of the value for UI binding and are refreshed on every accepted
 * change, while an attached BEditBox pushes typed numbers back through Value when it validates.
 */
namespace REX.Bridges.Common.Bridge
{
    using Autodesk.REX.Common;
    using Autodesk.REX.Controls.Common;
    using REX.Bridges.Common.Collections;
    using REX.Bridges.Common.Extension;
    using REX.Bridges.Common.Geometry;
    using REX.Bridges.Common.Resources.Dialogs.Common;
    using REX.Bridges.Common.Resources.Strings;
    using REX.Bridges.Common.Utilities;
    using BException = REX.Bridges.Common.BException;
    using REX.Common;
    using static REX.Common.REXUnits;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using System.Text;
    using System.Windows.Forms;

    public class BParameter<T> : IBParameter, IBParameterXmlSerializable, IBExtensionChildObject, IBExtensionObject, IComparable
        where T : IBUnit
    {
        #region Private Fields

        bool _refreshFromContext = true;

        #endregion

        #region Private Fields

        /// <summary>
        /// Backing list for the error messages; ErrorTexts wraps it read-only, and AddErrorText and
        /// ClearErrorTexts are the only writers shown here.
        /// </summary>
        private BCollection<string> _ErrorTextsCore = new BCollection<string>();

        private const string EmptyName = "Empty";
        /// <summary>
    /// Value Property Default Value
    ///
    /// Type: double
    /// </summary>
    public const double ValuePropertyDefaultValue = 0.0;
        public static readonly BParameter<T> Empty = null;

        /// <summary>
        /// Static, so in this generic class there is one cached comparer per closed type T, built
        /// on first use by the Comparer property from GetComparer.
        /// </summary>
        private static IBComparer<double> _Comparer;

        #endregion

        #region Events

        public event EventHandler ErrorTextChanged;

        public event EventHandler ValueChanged;

        public event EventHandler TransactionEnded;

        public event EventHandler VisibleChanged;

        public event EventHandler ReadOnlyChanged;
        #endregion

        #region Constructors

        /// <summary>
        /// Base constructor that every other overload chains to: value, default and undo start
        /// unset, so HasValue is false and Value reads as DefaultValue (0.0) until something is
        /// assigned; Visible starts true and ReadOnly false.
        /// </summary>
        public BParameter(BElement element, string name)
        {
            _BridgeName = null;
            _Element = element;
            _ErrorText = null;
            _Text = null;
            _ToolTipText = null;
            _Symbol = null;
            _Name = name;

            _UndoValue = new double?();
            _DefaultValue = new double?();
            _Value = new double?();

            this.ErrorTextChanged = null;
            this.ReadOnlyChanged = null;
            this.TransactionEnded = null;
            this.ValueChanged = null;
            this.VisibleChanged = null;

            _Visible = true;
            _ReadOnly = false;
            _EnumUnits = null;
            _UserValidation = null;
            _ValidationFunctions = null;
            _EditBox = null;
        }

        /// <summary>
        /// Name stays null here; when bridgeName is non-empty the display text is looked up from
        /// the element's bridge with this partly built parameter, before the symbol is assigned.
        /// </summary>
        public BParameter(BElement element, string bridgeName, string symbol)
            : this(element, null)
        {
            _BridgeName = bridgeName;
            if (!string.IsNullOrEmpty(bridgeName))
            {
                _Text = element.Bridge.GetParameterText(this);
            }
            _Symbol = symbol;
        }

        /// <summary>
        /// Only sets the default; HasValue stays false, so Value returns defaultValue until the
        /// first assignment.
        /// </summary>
        public BParameter(BElement element, string bridgeName, string symbol, double defaultValue)
            : this(element, bridgeName, symbol)
        {
            _DefaultValue = defaultValue;
        }

        /// <summary>
        /// Sets the stored value directly without going through the Value setter, so no
        /// transaction, log entry, validation or change notification happens.
        /// </summary>
        public BParameter(BElement element, string bridgeName, string symbol, double defaultValue, double value)
            : this(element, bridgeName, symbol, defaultValue)
        {
            _Value = value;
        }

        /// <summary>
        /// Uses a plain name instead of a bridge name and takes the display text as given, so no
        /// bridge lookup is made; the value is stored directly like the overload above.
        /// </summary>
        public BParameter(BElement element, string name, string symbol, double value, string text)
            : this(element, name)
        {
            _Symbol = symbol;
            _Value = value;
            _Text = text;
        }

        /// <summary>
        /// GroupText is looked up only after the group name is assigned, since the parameter itself
        /// is passed to the lookup; without this overload GroupName keeps its initial value of
        /// Other and GroupText stays null.
        /// </summary>
        public BParameter(BElement element, string bridgeName, string symbol, string groupName)
            : this(element, bridgeName, symbol)
        {
            _GroupName = groupName;
            _GroupText = Element.Bridge.GetParameterGroupText(this);
        }

        #endregion

        #region Properties

        public bool RefreshFromContext
        {
            get { return _refreshFromContext; }
            set { _refreshFromContext = value; }
        }

        /// <summary>
        /// Created once and cached; reads go through this wrapper so callers cannot add or remove
        /// messages directly.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<string> ErrorTexts
        {
            get
            {
                if (_ErrorTexts == null)
                {
                    _ErrorTexts = _ErrorTextsCore.AsReadOnly();
                }
                return _ErrorTexts;
            }
        }

        public string BridgeName
        {
            get
            {
                return _BridgeName;
            }
            set
            {
                if (_BridgeName != value)
                {
                    _BridgeName = value;
                }
            }
        }

        /// <summary>
        /// An unset default reads as ValuePropertyDefaultValue, 0.0.
        /// </summary>
        public double DefaultValue
        {
            get
            {
                if (!_DefaultValue.HasValue)
                {
                    return ValuePropertyDefaultValue;
                }
                else
                {
                    return _DefaultValue.Value;
                }
            }
        }

        public BEditBox EditBox
        {
            get
            {
                return _EditBox;
            }
            set
            {
                SetEditBoxCore(value);
            }
        }

        public BElement Element
        {
            get
            {
                return _Element;
            }
        }

        /// <summary>
        /// Resolved lazily from T through GetEnumUnits and kept for later reads.
        /// </summary>
        public EnumUnits EnumUnits
        {
            get
            {
                if (!_EnumUnits.HasValue)
                {
                    _EnumUnits = BParameter<T>.GetEnumUnits();
                }
                return _EnumUnits.Value;
            }
        }

        /// <summary>
        /// The private setter raises ErrorTextChanged only when the text actually differs; for
        /// example the first ClearErrorTexts turns null into an empty string and raises it, while
        /// later ones on an empty text raise nothing.
        /// </summary>
        public string ErrorText
        {
            get
            {
                return _ErrorText;
            }
            private set
            {
                if (_ErrorText != value)
                {
                    _ErrorText = value;
                    OnErrorTextChanged();
                }
            }
        }

        public BExtension Extension
        {
            get
            {
                return this.Element.Extension;
            }
        }

        /// <summary>
        /// True only after a value has been assigned; Value still returns DefaultValue when this is
        /// false, so callers that need to tell unset from zero must check here.
        /// </summary>
        public bool HasValue
        {
            get
            {
                return _Value != null;
            }
        }

        public string Name
        {
            get
            {
                return _Name;
            }
            set
            {
                if (_Name != value)
                {
                    _Name = value;
                }
            }
        }

        public bool ReadOnly
        {
            get
            {
                return _ReadOnly;
            }
            set
            {
                _ReadOnly = value;
            }
        }

        public string Symbol
        {
            get
            {
                return _Symbol;
            }
            set
            {
                if (_Symbol != value)
                {
                    _Symbol = value;
                }
            }
        }

        /// <summary>
        /// When no text is stored, falls back to Name followed by one exclamation mark, or else
        /// BridgeName followed by two, so a missing text shows up visibly; with neither name set it
        /// returns the stored null or empty text. For example, bridge name W with an empty lookup
        /// result reads as W!!.
        /// </summary>
        public string Text
        {
            get
            {
                if (string.IsNullOrEmpty(_Text))
                {
                    if (!string.IsNullOrEmpty(this.Name))
                    {
                        return this.Name + "!";
                    }
                    if (!string.IsNullOrEmpty(this.BridgeName))
                    {
                        return this.BridgeName + "!!";
                    }
                }
                return _Text;
            }
            set
            {
                if (_Text != value)
                {
                    _Text = value;
                }
            }
        }

        /// <summary>
        /// Formats the current Value, including the default when unset, with the unit of T.
        /// </summary>
        public string DisplayFormattedValue
        {
            get
            {
                return DisplayFormatValue(this.Extension, Value);
            }
        }

        public REXApplication ThisApplication
        {
            get
            {
                return this.Element.ThisApplication;
            }
        }

        public REXContext ThisContext
        {
            get
            {
                return this.Element.ThisContext;
            }
        }

        public REXExtension ThisExtension
        {
            get
            {
                return this.Element.ThisExtension;
            }
        }

        public string ToolTipText
        {
            get { return _ToolTipText; }
            set { _ToolTipText = value; }
        }

        /// <summary>
        /// Binds UserValidationCore once a validation list exists; before that it returns the
        /// BEmpty delegate without caching it, so functions added later still take effect on the
        /// next read.
        /// </summary>
        public UserValidation UserValidation
        {
            get
            {
                if (_UserValidation == null)
                {
                    if (_ValidationFunctions != null)
                    {
                        _UserValidation = UserValidationCore;
                    }
                    else
                    {
                        return BEmpty.UserValidation;
                    }
                }
                return _UserValidation;
            }
        }

        /// <summary>
        /// Same lazy binding as UserValidation, for the text validators used by TextValue.
        /// </summary>
        public UserTextValidation UserTextValidation
        {
            get
            {
                if (_UserTextValidation == null)
                {
                    if (_TextValidationFunctions != null)
                    {
                        _UserTextValidation = UserTextValidationCore;
                    }
                    else
                    {
                        return BEmpty.UserTextValidation;
                    }
                }
                return _UserTextValidation;
            }
        }

        /// <summary>
        /// Creates the list on first access; AddValidationFunction goes through here, which is what
        /// lets UserValidation switch to UserValidationCore.
        /// </summary>
        private List<Func<IBParameter, double, bool>> ValidationFunctions
        {
            get
            {
                if (_ValidationFunctions == null)
                {
                    _ValidationFunctions = new List<Func<IBParameter, double, bool>>();
                }
                return _ValidationFunctions;
            }
        }

        private List<Func<IBParameter, string, bool>> TextValidationFunctions
        {
            get
            {
                if (_TextValidationFunctions == null)
                {
                    _TextValidationFunctions = new List<Func<IBParameter, string, bool>>();
                }
                return _TextValidationFunctions;
            }
        }

        public double Value
        {
            get
            {
                if (_Value == null)
                {
                    return DefaultValue;
                }
                else
                {
                    return _Value.Value;
                }
            }
            set
            {
                // In debug settings a NaN assignment shows the transaction log in a message box
                // before the assignment continues.
                if ((double.IsNaN(value)) && Extension.ExtensionSettings.Debug)
                {
                    MessageBox.Show("NaN" + Environment.NewLine + Extension.Transaction.Log.ToString());
                }
                // Work is done only for the first assignment or for a value that the comparer of T
                // does not treat as equal to the current one, so re-assigning the same number
                // starts no transaction and raises no event.
                if ((_Value == null) || !this.Equals(value))
                {
                    this.Extension.Transaction.Start(this);
                    bool cancelOperation = false;
                    this.Extension.Transaction.AppendLog(this, value, _Value ?? double.NaN);
                    // Keeps the value from before the first change in the transaction; for example
                    // with 2 stored, assigning 3 and then 4 in one transaction leaves 2 here, and
                    // a cancelled transaction restores it in OnTransactionEnded.
                    if (_UndoValue == null)
                    {
                        _UndoValue = _Value;
                    }
                    // The handler is detached before it is attached, so several changes in one
                    // transaction leave a single handler, which OnTransactionEnded detaches.
                    this.Extension.Transaction.Ended -= OnTransactionEnded;
                    this.Extension.Transaction.Ended += OnTransactionEnded;
                    _Value = value;
                    // Validators are called with the display-unit value, which UserValidationCore
                    // converts back with FromDisplay before handing it to each validation
                    // function.
                    var displayValue = Extension.UnitsBridge.AsDisplay(value, UnitType);
                    // While the element is initializing, validation is skipped and the change is
                    // always accepted; otherwise a failed validation does not undo the assignment
                    // here but marks the transaction as cancelled for End.
                    if (this.Element.Initializing || this.UserValidation(displayValue, null))
                    {
                        OnValueChanged();
                    }
                    else
                    {
                        cancelOperation = true;
                    }
                    // Ends the transaction started above, passing the cancel flag; any restore of
                    // the old value happens in OnTransactionEnded, not in this setter.
                    this.Extension.Transaction.End(this, cancelOperation);
                }
            }
        }

        public bool Visible
        {
            get
            {
                return _Visible;
            }
            set
            {
                _Visible = value;
            }
        }

        public BParameterEditType EditType
        {
            get { return _EditType; }
        }

        /// <summary>
        /// Setting the group name also refreshes GroupText from the bridge, so the two stay in
        /// step.
        /// </summary>
        public string GroupName
        {
            get
            {
                return _GroupName;
            }
            set
            {
                _GroupName = value;
                _GroupText = Element.Bridge.GetParameterGroupText(this);
            }
        }

        public string GroupText
        {
            get
            {
                return _GroupText;
            }
        }

        IBExtensionObject IBExtensionChildObject.ExtensionParentObject
        {
            get { return Element; }
        }

        /// <summary>
        /// The serialization view reads and writes the raw fields: BridgeName without the change
        /// check and Text without the Name or BridgeName fallback, so a missing text is written as
        /// missing rather than as the marked fallback.
        /// </summary>
        string IBParameterXmlSerializable.BridgeName
        {
            get
            {
                return _BridgeName;
            }
            set
            {
                _BridgeName = value;
            }
        }

        string IBParameterXmlSerializable.Text
        {
            get
            {
                return _Text;
            }
            set
            {
                _Text = value;
            }
        }

        bool IBParameterXmlSerializable.Visible
        {
            get
            {
                return _Visible;
            }
            set
            {
                _Visible = value;
            }
        }

        string IBParameterXmlSerializable.Symbol
        {
            get
            {
                return _Symbol;
            }
            set
            {
                _Symbol = value;
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Forgets the recorded undo value, so a later cancel cannot restore it and the next Value
        /// assignment records a fresh one.
        /// </summary>
        public virtual void ResetUndoValue()
        {
            _UndoValue = null;
        }

        /// <summary>
        /// Null, empty and duplicate messages are ignored; otherwise the message is added and
        /// ErrorText is rebuilt as all messages joined by newlines, so two failing validators give
        /// two lines.
        /// </summary>
        public void AddErrorText(string text)
        {
            if (!string.IsNullOrEmpty(text) && !this.ErrorTexts.Contains(text))
            {
                _ErrorTextsCore.Add(text);
                ErrorText = string.Join(Environment.NewLine, ErrorTexts);
            }
        }

        /// <summary>
        /// Empties the list and sets ErrorText to an empty string, which raises ErrorTextChanged
        /// only if the text was not already empty.
        /// </summary>
        public void ClearErrorTexts()
        {
            _ErrorTextsCore.Clear();
            ErrorText = string.Empty;
        }

        public void AddValidationFunction(Func<IBParameter, double, bool> validationFunction)
        {
            ValidationFunctions.Add(validationFunction);
        }

        public void ClearValidationFunction(Func<IBParameter, double, bool> validationFunction)
        {
            ValidationFunctions.Clear();
        }

        public void RemoveValidationFunction(Func<IBParameter, double, bool> validationFunction)
        {
            ValidationFunctions.Remove(validationFunction);
        }

        public void AddTextValidationFunction(Func<IBParameter, string, bool> textValidationFunction)
        {
            TextValidationFunctions.Add(textValidationFunction);
        }

        public void ClearTextValidationFunction(Func<IBParameter, string, bool> textValidationFunction)
        {
            TextValidationFunctions.Clear();
        }

        public void RemoveTextValidationFunction(Func<IBParameter, string, bool> textValidationFunction)
        {
            TextValidationFunctions.Remove(textValidationFunction);
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Chooses the tolerance comparer by exact match on T: IBAngle and IBLength get their own
        /// comparers, any other type the general double comparer.
        /// </summary>
        public static IBComparer<double> GetComparer()
        {
            if (typeof(T) == typeof(IBAngle))
            {
                return BComparer.Angle.Default;
            }
            else
                if (typeof(T) == typeof(IBLength))
            {
                return BComparer.Length.Default;
            }
            else
                return BComparer<double>.Default;
        }


        /// <summary>
        /// Maps T to a unit kind with the same exact-type test: IBAngle gives degrees, IBLength
        /// length, and IBNumber or any other type gives number.
        /// </summary>
        public static EnumUnits GetEnumUnits()
        {
            if (typeof(T) == typeof(IBAngle))
            {
                return EnumUnits.eU_DEGREE;
            }
            else
                if (typeof(T) == typeof(IBLength))
            {
                return EnumUnits.eU_LENGTH;
            }
            else
                if (typeof(T) == typeof(IBNumber))
            {
                return EnumUnits.eU_NUMBER;
            }
            else
                return EnumUnits.eU_NUMBER;
        }

        /// <summary>
        /// Caches GetComparer's result in the static field, so the type test runs once per closed
        /// type T.
        /// </summary>
        public static IBComparer<double> Comparer
        {
            get
            {
                if (_Comparer == null)
                {
                    _Comparer = GetComparer();
                }
                return _Comparer;
            }
        }

        /// <summary>
        /// Static, so it can format a value for T without an instance, given the extension whose
        /// units bridge does the formatting.
        /// </summary>
        public static string DisplayFormatValue(BExtension extension, double value)
        {
            return extension.UnitsBridge.Format(value, (BType<IBUnit>)typeof(T), true);
        }

        /// <summary>
        /// Runs every validation function on the value converted back from display units; &amp;= on
        /// bool does not short-circuit, so all validators run even after one fails and each can add
        /// its message. If all pass, the error texts are cleared. With Positive and NonNegative
        /// registered, -1 fails both and leaves two messages, while 0 fails only Positive.
        /// </summary>
        private bool UserValidationCore(double displayValue, IUnitObject unitObject)
        {
            bool valid = true;
            if (_ValidationFunctions != null)
            {
                double value = this.Extension.UnitsBridge.FromDisplay(displayValue, UnitType);
                foreach (var validationFunction in this.ValidationFunctions)
                {
                    valid &= validationFunction(this, value);
                }
            }
            if (valid)
            {
                ClearErrorTexts();
            }
            return valid;
        }

        /// <summary>
        /// Text counterpart of UserValidationCore: the string is passed unchanged to every text
        /// validator, all of them run, and the error texts are cleared only when all succeed.
        /// </summary>
        private bool UserTextValidationCore(string value, IUnitObject unitObject)
        {
            bool valid = true; ;
            if (_TextValidationFunctions != null)
            {
                foreach (var validationFunction in this.TextValidationFunctions)
                {
                    valid &= validationFunction(this, value);
                }
            }
            if (valid)
            {
                ClearErrorTexts();
            }
            return valid;
        }
        #endregion

        /// <summary>
        /// A null argument gives 0 for an unset parameter and -1 for a set one; another parameter
        /// of the same T is compared by Value, so unset ones compare through their default.
        /// Anything that is neither of these nor a comparable non-parameter value, including a
        /// parameter of another unit type, gives 0.
        /// </summary>
        public int CompareTo(object value)
        {
            int result = 0;
            if (value == null)
            {
                result = this.HasValue ? -1 : 0;
            }
            else
                if (value is BParameter<T>)
                {
                    BParameter<T> other = (BParameter<T>)value;
                    result = this.Value.CompareTo(other.Value);
                }
                else
                    if (value is IComparable && !(value is IBParameter))
                    {
                        result = (value as IComparable).CompareTo(this.Value);
                    }
            return result;
        }

        /// <summary>
        /// Null equals an unset parameter, and a double-like value is compared with Value through
        /// the comparer of T, so a number within its tolerance counts as equal; the Value setter
        /// relies on this test to skip unchanged assignments. Objects that are neither parameters
        /// of T nor double-like are never equal.
        /// </summary>
        public override bool Equals(object value)
        {
            bool result = false;
            if (value == null)
            {
                result = !this.HasValue;
            }
            else
                if (value is BParameter<T>)
                {
                    BParameter<T> other = (BParameter<T>)value;
                    result = !(this.HasValue ^ other.HasValue) || BParameter<T>.Comparer.Equals(this.Value, other.Value);
                }
                else
                    if (value.IsDouble())
                    {
                        result = BParameter<T>.Comparer.Equals(value.AsDouble(), this.Value);
                    }
            return result;

        }

        /// <summary>
        /// Every parameter returns the same hash code, which keeps hashing consistent with an
        /// Equals built on tolerance and null rules; hashed collections still work but place all
        /// parameters in one bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return 0;
        }

        /// <summary>
        /// Builds a one-line description for logs and debugging: group text, bridge name, name and
        /// symbol separated by slashes, with bracketed markers for missing parts, then the text,
        /// the raw Value and its formatted display.
        /// </summary>
        public override string ToString()
        {
            StringBuilder builder = new StringBuilder();
            builder.Append(string.IsNullOrEmpty(this.GroupText) ? "[NO GROUP TEXT]" : this.GroupText);
            builder.Append("/");
            builder.Append(string.IsNullOrEmpty(this.BridgeName) ? "[NO BRIDGE NAME]" : this.BridgeName);
            builder.Append("/");
            builder.Append(string.IsNullOrEmpty(this.Name) ? "[NO NAME]" : this.Name);
            builder.Append("/");
            builder.Append(string.IsNullOrEmpty(this.Symbol) ? "[NO SYMBOL]" : this.Symbol);
            builder.Append(" : (" + this.Text + ")");
            builder.Append(" = ");
            builder.Append(this.Value);
            builder.Append(" (" + this.DisplayFormattedValue + ")");
            return builder.ToString();
        }

        private void OnErrorTextChanged()
        {

            if (this.ErrorTextChanged != null)
            {
                this.ErrorTextChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Refreshes both UI items before notifying, creating them on first use through their
        /// getters; the element notification and ValueChanged are raised only when the bridge has
        /// NotifyParameterValueChanged set, but the items are refreshed either way.
        /// </summary>
        private void OnValueChanged()
        {
            EditBoxItem.Refresh();
            ComboBoxItem.Refresh();

            if (this.Element.Bridge.NotifyParameterValueChanged)
            {
                Element.NotifyParameterChanged(this);
                if (this.ValueChanged != null)
                {
                    this.ValueChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// On cancel it restores the numeric and text values recorded before the first change and
        /// tells the element, without raising ValueChanged; on success it only drops the undo state
        /// and raises TransactionEnded. Both paths reset _UndoTextValueSet so TextValue can be set
        /// again in the next transaction, and the handler detaches itself.
        /// </summary>
        private void OnTransactionEnded(object sender, BExtensionTransactionEndedEventArgs e)
        {
            if (e.Cancelled)
            {
                _Value = _UndoValue;
                _TextValue = _UndoTextValue;
                this.Element.NotifyParameterChanged(this);
                _UndoValue = null;
                _UndoTextValue = null;
                _UndoTextValueSet = false;
            }
            else
            {
                _UndoValue = null;
                _UndoTextValue = null;
                _UndoTextValueSet = false;
                if (this.TransactionEnded != null)
                {
                    this.TransactionEnded(this, EventArgs.Empty);
                }
            }
            this.Extension.Transaction.Ended -= OnTransactionEnded;
        }

        private void OnReadOnlyChanged()
        {
            if (this.ReadOnlyChanged != null)
            {
                this.ReadOnlyChanged(this, EventArgs.Empty);
            }
        }

        private void OnVisibleChanged()
        {
            if (this.VisibleChanged != null)
            {
                this.VisibleChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Rounds with the comparer of T: a parameter of the same T is rounded by its Value,
        /// another convertible non-parameter value by its double conversion, and anything else,
        /// including null, yields the rounded zero.
        /// </summary>
        public double Round(object value)
        {
            double result = BParameter<T>.Comparer.Round(0);
            if (value is BParameter<T>)
            {
                BParameter<T> other = (BParameter<T>)value;
                result = BParameter<T>.Comparer.Round(other.Value);
            }
            else
                if (value is IConvertible && !(value is IBParameter))
                {
                    result = BParameter<T>.Comparer.Round((value as IConvertible).ToDouble(null));
                }
            return result;
        }
        #region Public Methods

        /// <summary>
        /// Returns the attached edit box, or null when none is set.
        /// </summary>
        public Control GetControl()
        {
            return this.EditBox;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Moves the Validating handler from the old box to the new one, so only the current box
        /// writes back into this parameter, and seeds the new box with the current Value through
        /// the extension's DFM.
        /// </summary>
        private void SetEditBoxCore(BEditBox value)
        {
            if (EditBox != null)
            {
                EditBox.Validating -= OnEditBoxValidating;
            }
            _EditBox = value;
            if (EditBox != null)
            {
                EditBox.Validating += OnEditBoxValidating;
                this.Extension.DFM.SetDataBase(EditBox, Value);
            }
        }

        /// <summary>
        /// Reads the number from the edit box and assigns it through Value, so it goes through the
        /// transaction and validation. If Value afterwards does not match the number read by the
        /// comparer of T, the Validating event is cancelled and a fixed error text is set.
        /// </summary>
        private void OnEditBoxValidating(object sender, CancelEventArgs e)
        {

            double getReturn = this.Extension.DFM.GetDataBase(EditBox);

            Value = getReturn;
            if (!BParameter<T>.Comparer.Equals(Value, getReturn))
            {
                e.Cancel = true;

                ErrorText = "Pobrać errory z mostu i wywietlić";
            }
        }
        #endregion


        #region Public Methods
        /// <summary>
        /// Snapshot of the parameter value for edit-box binding: it copies Value on construction
        /// and on Refresh, and its own Value setter changes only the copy, never the parameter.
        /// Error text and validation are read from the parameter.
        /// </summary>
        protected class BParameterEditBoxItem : IBParameterItem, IBEditBoxItem
        {
            #region Private Fields
            BParameter<T> _ParameterCore;

            double _Value;
            #endregion

            #region Private Constructors
            public BParameterEditBoxItem(BParameter<T> parameter)
            {
                this._ParameterCore = parameter;
                this.Refresh();
            }

            #endregion

            #region Private Methods
            public virtual void Refresh()
            {
                _Value = ParameterCore.Value;
            }
            #endregion

            public override string ToString()
            {
                string result = this.ParameterCore.Element + " " + this.ParameterCore.Name + " " + this.ParameterCore.Value + " " + this.Value;
                return result;
            }

            #region Events
            /// <summary>
            /// Subscriptions are passed straight through to the parameter's own event, so the item
            /// holds no handlers itself.
            /// </summary>
            public event EventHandler ErrorTextChanged
            {
                add { this.ParameterCore.ErrorTextChanged += value; }
                remove { this.ParameterCore.ErrorTextChanged -= value; }
            }
            #endregion

            #region Private Properties
            protected BParameter<T> ParameterCore
            {
                get { return _ParameterCore; }
                set { _ParameterCore = value; }
            }
            #endregion

            #region IBEditBoxItem Members

            public string ErrorText
            {
                get
                {
                    return ParameterCore.ErrorText;
                }
            }

            /// <summary>
            /// Accepts only values that pass IsDouble; anything else leaves the copy unchanged.
            /// </summary>
            public object Value
            {
                get
                {
                    return _Value;
                }
                set
                {
                    if (value.IsDouble())
                    {
                        _Value = value.AsDouble();
                    }
                }
            }

            public UserValidation UserValidation
            {
                get
                {
                    return ParameterCore.UserValidation;
                }
            }

            BParameter<T> IBParameterItem.Parameter
            {
                get { return ParameterCore; }
            }
            #endregion
        }

        /// <summary>
        /// Adds a data source and selected index to the edit-box item; Refresh re-selects the entry
        /// that matches the copied value. The base constructor calls the virtual Refresh, which
        /// runs this override before a data source exists, so Set does nothing then.
        /// </summary>
        protected class BParameterComboBoxItem : BParameterEditBoxItem, IBComboBoxItem
        {
            #region Private Fields
            object _DataSource;

            int _SelectedIndex;
            #endregion

            #region Private Constructors
            public BParameterComboBoxItem(BParameter<T> parameter)
                : base(parameter)
            {
            }

            #endregion

            #region Public Methods
            /// <summary>
            /// Refreshes first, against the previous data source, and then stores the given source
            /// and index, so the index passed in is the one that remains.
            /// </summary>
            public virtual void Preset(object dataSource, int selectedIndex)
            {
                this.Refresh();
                _DataSource = dataSource;
                _SelectedIndex = selectedIndex;
            }

            /// <summary>
            /// Selects the first item for which the value's Equals returns true, or -1 when none
            /// does; for a boxed double this needs an item that is a double of exactly the same
            /// number, with no tolerance. When the data source is not enumerable, SelectedIndex is
            /// left as it was.
            /// </summary>
            public virtual void Set(object value)
            {
                IEnumerable dataSource = DataSource as IEnumerable;
                if (dataSource != null)
                {
                    int selectedIndex = -1;
                    int index = -1;
                    foreach (object item in dataSource)
                    {
                        index++;
                        if (value.Equals(item))
                        {
                            selectedIndex = index;
                            break;
                        }
                    }
                    SelectedIndex = selectedIndex;
                }
            }
            #endregion

            #region Public Methods
            public override void Refresh()
            {
                base.Refresh();
                Set(Value);
            }
            #endregion

            #region IBComboBoxItem Members

            public object DataSource
            {
                get
                {
                    return _DataSource;
                }
                set
                {
                    _DataSource = value;
                }
            }

            public int SelectedIndex
            {
                get
                {
                    return _SelectedIndex;
                }
                set
                {
                    _SelectedIndex = value;
                }
            }
            #endregion
        }

        /// <summary>
        /// Lets code holding an item reach the parameter behind it through an explicit interface
        /// member.
        /// </summary>
        protected interface IBParameterItem
        {
            BParameter<T> Parameter { get; }
        }

        /// <summary>
        /// Factories for common numeric validators. Each returns a function that tests the value
        /// and, on failure, adds a message to the parameter captured by the factory, not to the one
        /// the function is called with.
        /// </summary>
        public abstract class Validations
        {
            protected Validations()
            {
            }

            /// <summary>
            /// Passes values up to and including BConsts.LENGTH_MAX_VALUE_METERS; the value tested
            /// is the one UserValidationCore converted back from display units.
            /// </summary>
            public static Func<IBParameter, double, bool> MaxLengthValue(BParameter<T> parameter)
            {
                return (p, value) =>
                    {
                        var result = (value <= BConsts.LENGTH_MAX_VALUE_METERS);
                        if (result == false)
                        {
                            parameter.AddErrorText(Bridge.BParameter_ValidationError_MaxLenghtExceeded);
                        }
                        return result;
                    };
            }

            /// <summary>
            /// Rejects zero and negatives; for example 0 fails here but passes NonNegative.
            /// </summary>
            public static Func<IBParameter, double, bool> Positive(BParameter<T> parameter)
            {
                return (p, value) =>
                    {
                        var result = value > 0;
                        if (result == false)
                        {
                            parameter.AddErrorText(Bridge.BParameter_ValidationError_PositiveValue);
                        }
                        return result;
                    };
            }

            /// <summary>
            /// Accepts zero and positive values; NaN fails both this and Positive, since
            /// comparisons with NaN are false.
            /// </summary>
            public static Func<IBParameter, double, bool> NonNegative(BParameter<T> parameter)
            {
                return (p, value) =>
                {
                    var result = value >= 0;
                    if (result == false)
                    {
                        parameter.AddErrorText(Bridge.BParameter_ValidationError_NonNegativeValue);
                    }
                    return result;
                };
            }
        }
        #endregion
        #region Private Fields
        /// <summary>
        /// Lazily created read-only wrapper over _ErrorTextsCore.
        /// </summary>
        System.Collections.ObjectModel.ReadOnlyCollection<string> _ErrorTexts;

        string _BridgeName;

        /// <summary>
        /// The default value for this parameter. Can be set in constructor.
        /// </summary>
        double? _DefaultValue;

        BEditBox _EditBox;

        readonly BElement _Element;

        EnumUnits? _EnumUnits;

        string _ErrorText;

        string _Name;

        bool _ReadOnly;

        string _Symbol;

        string _Text;

        string _ToolTipText;

        /// <summary>
        /// Holds the numeric value from before the first change in the running transaction; null
        /// means none is recorded.
        /// </summary>
        double? _UndoValue;

        string _UndoTextValue;

        /// <summary>
        /// Set when TextValue records its undo value in a transaction and cleared in
        /// OnTransactionEnded; a second TextValue assignment while it is set throws.
        /// </summary>
        bool _UndoTextValueSet = false;

        UserValidation _UserValidation;

        UserTextValidation _UserTextValidation;

        List<Func<IBParameter, double, bool>> _ValidationFunctions;

        List<Func<IBParameter, string, bool>> _TextValidationFunctions;

        /// <summary>
        /// Null until the first assignment; HasValue tests this field, while Value reads
        /// DefaultValue in its place.
        /// </summary>
        double? _Value;

        bool _Visible;

        BParameterEditType _EditType;

        /// <summary>
        /// Group used when no constructor or setter supplies one; GroupText is not derived for it
        /// until GroupName is set.
        /// </summary>
        string _GroupName = "Other";

        string _GroupText;

        /// <summary>
        /// Starts at -1, no selection.
        /// </summary>
        int _SelectedIndex = -1;

        /// <summary>
        /// The getter creates the combo-box item on first use. The setter does not replace the
        /// stored item: it copies a double-like value from the given item into Value and then
        /// re-selects that value in the existing item, if any.
        /// </summary>
        public IBComboBoxItem ComboBoxItem
        {
            get
            {
                if (_ComboBoxItem == null)
                {
                    _ComboBoxItem = new BParameterComboBoxItem(this);
                }
                return _ComboBoxItem;
            }
            set
            {
                IBComboBoxItem comboBoxItem = value;
                if (comboBoxItem != null && value.Value.IsDouble())
                {
                    this.Value = value.Value.AsDouble();
                    if (_ComboBoxItem != null)
                    {
                        _ComboBoxItem.Set(Value);
                    }
                }
            }
        }

        BParameterComboBoxItem _ComboBoxItem;

        /// <summary>
        /// As with ComboBoxItem, the setter only transfers the given item's value into Value; the
        /// stored item is refreshed by OnValueChanged when the change is accepted.
        /// </summary>
        public IBEditBoxItem EditBoxItem
        {
            get
            {
                if (_EditBoxItem == null)
                {
                    _EditBoxItem = new BParameterEditBoxItem(this);
                }
                return _EditBoxItem;
            }
            set
            {
                IBEditBoxItem editBoxItem = value;
                if (editBoxItem != null && value.Value.IsDouble())
                {
                    this.Value = value.Value.AsDouble();
                }
            }
        }

        BParameterEditBoxItem _EditBoxItem;

        private Dictionary<double, double> _ValuesCore;
        #endregion

        #region IBParameterWIP Members
        BType<IBUnit> _UnitType = null;

        /// <summary>
        /// Built once from typeof(T); used to convert between display and stored units and to tell
        /// text parameters from numeric ones.
        /// </summary>
        public BType<IBUnit> UnitType
        {
            get
            {
                if (_UnitType == null)
                {
                    _UnitType = new BType<IBUnit>(typeof(T));
                }
                return _UnitType;
            }
        }
        #endregion
        #region IBParameterXmlSerializable Members

        bool _Mass;

        public virtual bool Mass
        {
            get
            {
                return _Mass;
            }
            set
            {
                _Mass = value;
            }
        }

        bool _RevitXml;

        public virtual bool RevitXml
        {
            get
            {
                return _RevitXml;
            }
            set
            {
                _RevitXml = value;
            }
        }

        IList _DataSource;

        public virtual IList DataSource
        {
            get
            {
                return _DataSource;
            }
            set
            {
                _DataSource = value;
            }
        }

        public virtual int SelectedIndex
        {
            get
            {
                return _SelectedIndex;
            }
            set
            {
                _SelectedIndex = value;
            }
        }

        string _TextValue;

        /// <summary>
        /// Text parameters keep their string in _TextValue; for any other unit type the getter
        /// formats the numeric Value and the setter does nothing.
        /// </summary>
        public virtual string TextValue
        {
            get
            {

                if (this.UnitType.Equals(BUnitType.Text))
                {
                    return _TextValue;
                }
                else
                {
                    string result = this.Extension.UnitsBridge.Format(this.Value, UnitType);
                    return result;
                }
            }
            set
            {
                if (this.UnitType.Equals(BUnitType.Text))
                {
                    // The value is stored and checked before the transaction starts; the old text
                    // is kept so it can become the undo value below.
                    string oldTextValue = _TextValue;
                    _TextValue = value;

                    if (UserTextValidation(value, null))
                    {
                        OnValueChanged();
                    }

                    this.Extension.Transaction.Start(this);
                    bool cancelOperation = false;
                    // Only one text assignment per transaction is allowed: the first records the
                    // old text and attaches OnTransactionEnded, which clears the flag, and a
                    // second assignment before the transaction ends goes to the throwing branch. A
                    // change counts only when the text differs and not both are null or empty, so
                    // null replaced by an empty string is no change.
                    if (!_UndoTextValueSet)
                    {
                        _UndoTextValue = oldTextValue;
                        _UndoTextValueSet = true;
                        this.Extension.Transaction.Ended += OnTransactionEnded;
                        if (oldTextValue != value && (!string.IsNullOrEmpty(value) || !string.IsNullOrEmpty(oldTextValue)))
                        {
                            _TextValue = value;
                            if (this.UserTextValidation(value, null))
                            {
                                OnValueChanged();
                            }
                            else
                            {
                                cancelOperation = true;
                            }
                        }
                    }
                    else
                    {
                        BException.ThrowInvalidOperationExceptionSecondAttemptToSetParameterValueInOneTransaction(this.Element.Name, this.BridgeName, this.Extension.Transaction.Log.ToString());
                    }

                    this.Extension.Transaction.End(this, cancelOperation);

                    return;
                }
            }
        }

        bool _CrossSection = false;

        public virtual bool CrossSection
        {
            get
            {
                return _CrossSection;
            }
            set
            {
                _CrossSection = value;
            }
        }
        #endregion
    }
}
