using System;
using System.Windows.Forms;
using System.Drawing;

namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// класс - обработчик параметров контроллов
    /// </summary>
    public class RbcsParameterHandler
    {
        /// <summary>
        /// объекты контроллов - указатель на обработчик контроллов
        /// </summary>
        private Control control;

        /// <summary>
        /// объекты контроллов - указатель на поле
        /// </summary>
        private TextBox textBox;

        /// <summary>
        /// объекты контроллов - указатель на поле
        /// </summary>
        private NumericUpDown numericUpDown;

        /// <summary>
        /// объекты контроллов - указатель на поле
        /// </summary>
        private ComboBox comboBox;

        /// <summary>
        /// объекты контроллов - указатель на поле
        /// </summary>
        private CheckBox checkBox;

        /// <summary>
        /// объекты контроллов - указатель на поле
        /// </summary>
        private RadioButton radioButton;
        
        /// <summary>
        /// блок параметров - описание поведения объекта
        /// </summary>
        private bool updating = false;

        /// <summary>
        /// блок параметров - описание объекта
        /// флаг общности свойств
        /// </summary>
        private bool commonValue = true;
        
        /// <summary>
        /// блок параметров - описание объекта
        /// </summary>
        private RbcsCollection<RbcsParameter> parameters = new RbcsCollection<RbcsParameter>();       

        /// <summary>
        /// блок параметров - описание объекта
        /// общее значение параметра
        /// </summary>
        private string commonText = "";

        /// <summary>
        /// блок параметров - описание объекта
        /// общее значение видимости контроллов
        /// </summary>
        private bool firstVisible = true;

        /// <summary>
        /// блок параметров - описание объекта
        /// общее значение доступности
        /// </summary>
        private bool firstEnabled = true;

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// одиночное значение валидации
        /// </summary>
        private bool firstValid = true;

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// общее значение параметра видимости
        /// </summary>
        private bool commonVisible = true;

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// общее значение параметра доступности
        /// </summary>
        private bool commonEnabled = true;

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// общее значение параметра валидации
        /// </summary>
        private bool commonValid = true;

        /// <summary>
        /// системные объекты RCAD - глобальное общее значение системных единиц измерения
        /// </summary>
        private int units = 1;

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// общее одиночное значение (объектная связь вместо ссылочной)
        /// </summary>
        private double commonNumeric = 0;

        /// <summary>
        /// связь с системными объектами RCAD - локальное общее одиночное значение единиц измерения
        /// </summary>
        private Autodesk.SOLRADEX.Root.eRBCT_UNITS_TYPE unitsType;

        /// <summary>
        /// связь с системными объектами RCAD - указатель на интерфейс
        /// </summary>
        private Autodesk.SOLRADEX.Root.IRbctDotRcad rcad;

        /// <summary>
        /// связь с системными объектами RCAD - указатель на интерфейс
        /// </summary>
        private Autodesk.SOLRADEX.Root.IRbctDotUnitUtil unitUtil;        

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// значение индекса объекта в маркере Tag
        /// </summary>
        private int index;
        
        /// <summary>
        /// блок общих алгоритмов объекта - ссылка на конвертер
        /// </summary>
        private RbcsConvert converter = new RbcsConvert();

        /// <summary>
        /// блок общих алгоритмов объекта - алгоритм инициализации объекта в терминах RCAD
        /// </summary>
        /// <param name="UniType">тип единиц измерения</param>
        /// <param name="Rcad">ссылка на объект системных событий</param>
        /// <param name="Idx">индекс объекта в маркере Tag</param>
        public RbcsParameterHandler(Autodesk.SOLRADEX.Root.eRBCT_UNITS_TYPE UniType, Autodesk.SOLRADEX.Root.IRbctDotRcad Rcad, Int32 Idx)
        {
            // The unit utility is fetched once, when the handler is built. Every later conversion
            // depends on its imperial-mode flag at the moment of the call.
            index = Idx;
            rcad = Rcad;
            unitUtil = (Autodesk.SOLRADEX.Root.IRbctDotUnitUtil)rcad.GetUnitUtil(Autodesk.SOLRADEX.Root.eRBCT_APPLICATION.RBCT_APP_TRIBON);            
            // The global unit setting is copied here, so later changes to GardeTro.RbcsUnits do
            // not reach an existing handler.
            units = GardeTro.RbcsUnits;
            unitsType = UniType;
        }

        /// <summary>
        /// перегрузка
        /// </summary>
        /// <param name="UniType">тип единиц измерения</param>
        /// <param name="Idx">индекс объекта в маркере Tag</param>
        public RbcsParameterHandler(Autodesk.SOLRADEX.Root.eRBCT_UNITS_TYPE UniType, Int32 Idx)
        {
            index = Idx;
            // This overload takes the shared GardeTro.Rcad, so that must already be set, or the
            // GetUnitUtil call on the next line fails.
            rcad = GardeTro.Rcad;
            unitUtil = (Autodesk.SOLRADEX.Root.IRbctDotUnitUtil)rcad.GetUnitUtil(Autodesk.SOLRADEX.Root.eRBCT_APPLICATION.RBCT_APP_TRIBON);
            units = GardeTro.RbcsUnits;
            unitsType = UniType;            
        }

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// значение индекса объекта в маркере Tag - вернуть свойство
        /// </summary>
        public int Index
        {
            get
            {
                return index;
            }
        }

        /// <summary>
        /// блок параметров - описание поведения объекта
        /// установкв значения
        /// </summary>
        /// <param name="fParameter">объект параметра</param>
        public void setParameter(RbcsParameter fParameter)
        {
            // Subscribing to ValueSet rather than Change keeps the control in sync even while
            // HideParameterEvents is on. Adding the same parameter twice subscribes it twice and
            // lists it twice.
            fParameter.ValueSet += new EventHandler(OnParameterValueSet);
            fParameter.StatChange += new EventHandler(OnParameterStatChange);
            parameters.Add(fParameter);
        }

        /// <summary>
        /// обработчик события - изменение значений параметров в обычной комбинированной паре на уровне класса
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы события</param>
        private void OnParameterValueSet(Object sender, EventArgs e)
        {
            string st;
            // Parameters can be added before setControl; their events are ignored until a control
            // exists.
            if (object.ReferenceEquals(control, null))
                return;
            // The updating flag breaks the loop between control and parameter: writing the control
            // raises its change event, and that handler returns at once while the flag is set. An
            // exception in this method leaves the flag set, which blocks every later sync.
            if (!updating)
            {
                updating = true;
                Type etl = control.GetType();
                string es = etl.Name;

                // RbcsWeldCombo is matched by its base type name, so it is bound as a ComboBox.
                // Any other subclass of a control type matches no case and stays unbound.
                if (string.Compare(es, "RbcsWeldCombo") == 0)
                    es = etl.BaseType.Name;
                if (parameters.Count == 1)
                {
                    switch (es)
                    {
                        case "TextBox":
                            if (((RbcsParameter)sender).PType == RbcsParameterType.Numeric)
                            {                                
                                // In imperial mode the stored number is formatted by the host with
                                // 2 as its last argument; in metric mode the parameter's own text
                                // is shown.
                                if (unitUtil.IsImperialUnitModeOn())
                                {
                                    st = "";
                                    unitUtil.Numeric2String(((RbcsParameter)sender).NumericValue, ref st, unitsType, 2);
                                    textBox.Text = st;
                                }
                                else
                                    textBox.Text = ((RbcsParameter)sender).TextValue;
                            }
                            else
                            {
                                if (unitUtil.IsImperialUnitModeOn())
                                {
                                    string nconv = "", sconv = "";
                                    double[] pv = ((RbcsParameter)sender).ListValue;
                                    for (int i1 = 0; i1 < pv.Length; i1++)
                                    {
                                        unitUtil.Numeric2String(pv[i1], ref nconv, unitsType, 2);
                                        // Items are joined with the global separator, not the
                                        // parameter's own one, and each item comes from the host's
                                        // formatting.
                                        if (sconv.CompareTo("") == 0)
                                            sconv = nconv;
                                        else
                                            sconv = sconv.Trim() + GardeTro.ListSeparator + nconv;

                                    }
                                    textBox.Text = sconv;
                                }
                                else
                                    textBox.Text = ((RbcsParameter)sender).TextValue;
                            }

                            break;
                        case "NumericUpDown":
                            if (((RbcsParameter)sender).PType == RbcsParameterType.Numeric)
                            {
                                // Both branches parse TextValue with decimal.Parse, so imperial
                                // mode makes no difference here. A value outside the control's
                                // Minimum and Maximum throws when assigned to Value.
                                if (unitUtil.IsImperialUnitModeOn())
                                    numericUpDown.Value = decimal.Parse(((RbcsParameter)sender).TextValue);
                                else
                                    numericUpDown.Value = decimal.Parse(((RbcsParameter)sender).TextValue);
                            }
                            else
                            {
                                numericUpDown.Value = decimal.Parse(((RbcsParameter)sender).TextValue);
                            }
                            break;
                        case "ComboBox":
                            switch (((RbcsParameter)sender).ComboType)
                            {
                                case RbcsParameterComboType.Material:
                                case RbcsParameterComboType.Family:
                                case RbcsParameterComboType.ProfileSection:
                                    try
                                    {
                                        // A match at any position, the first item included, shows
                                        // the text; only no match falls to the index path. The number
                                        // is then used as a list position and the item text is
                                        // written back into the parameter. Its ValueSet is
                                        // swallowed by the updating flag, but Change and
                                        // StatChange still fire.
                                        if (comboBox.FindString(((RbcsParameter)sender).TextValue) >= 0)
                                            comboBox.Text = ((RbcsParameter)sender).TextValue;
                                        else
                                        {
                                            comboBox.SelectedIndex = (int)((RbcsParameter)sender).NumericValue;
                                            ((RbcsParameter)sender).TextValue = comboBox.Items[comboBox.SelectedIndex].ToString();
                                        }
                                    }
                                    catch
                                    {
                                        // When the index is out of range or the number does not
                                        // fit, the raw text is shown instead.
                                        comboBox.Text = ((RbcsParameter)sender).TextValue;
                                    }
                                    break;
                                case RbcsParameterComboType.Welding:
                                    try
                                    {
                                        // Welding combos always store the item's position in the
                                        // list; the parameter text then takes the item's caption.
                                        comboBox.SelectedIndex = (int)((RbcsParameter)sender).NumericValue;
                                        ((RbcsParameter)sender).TextValue = comboBox.Items[comboBox.SelectedIndex].ToString();
                                    }
                                    catch
                                    {
                                        comboBox.Text = ((RbcsParameter)sender).TextValue;
                                    }
                                    break;
                                default:
                                    if (((RbcsParameter)sender).PType == RbcsParameterType.Numeric)
                                    {
                                        if (unitUtil.IsImperialUnitModeOn())
                                        {
                                            st = "";
                                            unitUtil.Numeric2String(((RbcsParameter)sender).NumericValue, ref st, unitsType, 2);
                                            comboBox.Text = st;
                                        }
                                        else
                                            comboBox.Text = ((RbcsParameter)sender).TextValue;
                                    }
                                    else
                                    {
                                        comboBox.Text = ((RbcsParameter)sender).TextValue;
                                    }
                                    break;
                            }
                            break;
                        case "CheckBox":
                            // A check box or radio button is set from the numeric form, so any
                            // value that converts to true checks it.
                            checkBox.Checked = converter.ToBoolean(((RbcsParameter)sender).NumericValue);
                            break;
                        case "RadioButton":
                            radioButton.Checked = converter.ToBoolean(((RbcsParameter)sender).NumericValue);
                            break;
                    }
                }
                else
                {
                    // With several parameters, the first one resets the shared state and the last
                    // one writes the merged result to the control. Callers must therefore update
                    // all bound parameters in list order; updating only the last one compares it
                    // with stale shared text.
                    if (parameters.IndexOf((RbcsParameter)sender) == 0)
                    {
                        commonText = ((RbcsParameter)sender).TextValue;
                        commonNumeric = ((RbcsParameter)sender).NumericValue;
                        commonValue = true;
                    }
                    if (parameters.IndexOf((RbcsParameter)sender) == parameters.Count - 1)
                    {
                        // A mismatch blanks the control: an empty text box or combo, zero in a
                        // numeric box, an indeterminate check box, or an unchecked radio button.
                        if ((parameters.Count > 1) && (commonText != ((RbcsParameter)sender).TextValue))
                            commonValue = false;
                        switch (es)
                        {
                            case "TextBox":
                                if (commonValue)
                                    textBox.Text = commonText;
                                else
                                    textBox.Text = "";
                                break;
                            case "NumericUpDown":
                                // Shared text that is empty or not a number shows zero.
                                decimal commonDecimal;
                                if (commonValue && decimal.TryParse(commonText, out commonDecimal))
                                    numericUpDown.Value = commonDecimal;
                                else
                                    numericUpDown.Value = decimal.Parse("0");
                                break;
                            case "ComboBox":
                                if (commonValue)
                                    comboBox.Text = commonText;
                                else
                                    comboBox.Text = "";
                                break;
                            case "CheckBox":
                                if (commonValue)
                                    checkBox.Checked = converter.ToBoolean(commonNumeric);
                                else
                                    checkBox.CheckState = CheckState.Indeterminate;
                                break;
                            case "RadioButton":
                                if (commonValue)
                                    radioButton.Checked = converter.ToBoolean(commonNumeric);
                                else
                                    radioButton.Checked = false;
                                break;
                        }
                    }
                    else
                    {
                        if (commonText != ((RbcsParameter)sender).TextValue)
                            commonValue = false;
                    }
                }
                // The flag is cleared only after the control has been written, so the control's
                // own change handlers skip this update.
                updating = false;
            }
        }

        /// <summary>
        /// обработчик события - изменение значений параметров в обычной комбинированной паре на уровне класса
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы события</param>
        private void OnParameterStatChange(Object sender, EventArgs e)
        {
            if (object.ReferenceEquals(control, null))
                return;

            if (parameters.Count == 1)
            {
                // Invalid values turn the control red. Check boxes and radio buttons are reset to
                // the normal control colour just after, so they never show red.
                if (((RbcsParameter)sender).CheckValue())
                    control.BackColor = SystemColors.Window;
                else
                    control.BackColor = Color.Red;

                Type etl = control.GetType();
                string es = etl.Name;

                switch (es)
                {
                    case "CheckBox":
                    case "RadioButton":
                        control.BackColor = SystemColors.Control;
                        break;
                }
                control.Enabled = ((RbcsParameter)sender).Enabled;
                control.Visible = ((RbcsParameter)sender).Visible;
            }
            else
            {
                // Shared state follows the same first-to-last rule as values: the first parameter
                // sets the reference, and any later difference clears the matching common flag.
                if (parameters.IndexOf((RbcsParameter)sender) == 0)
                {
                    firstValid = ((RbcsParameter)sender).CheckValue();
                    firstEnabled = ((RbcsParameter)sender).Enabled;
                    firstVisible = ((RbcsParameter)sender).Visible;
                    commonVisible = true;
                    commonEnabled = true;
                    commonValid = true;
                }

                if (parameters.IndexOf((RbcsParameter)sender) == parameters.Count - 1)
                {
                    if (parameters.Count > 0)
                    {
                        if (firstValid != ((RbcsParameter)sender).CheckValue())
                            commonValid = false;
                        if (firstEnabled != ((RbcsParameter)sender).Enabled)
                            commonEnabled = false;
                        if (firstVisible != ((RbcsParameter)sender).Visible)
                            commonVisible = false;
                    }

                    // When all parameters agree, the control takes their shared enabled state.
                    // When they differ, the control is disabled. Visibility works the same way, so
                    // mixed visibility hides the control.
                    if (commonEnabled)
                        commonEnabled = ((RbcsParameter)sender).Enabled;
                    if (commonVisible)
                        commonVisible = ((RbcsParameter)sender).Visible;


                    // commonValid only records whether the results agree, not whether they passed.
                    // If every parameter fails the same way, the control stays in the normal
                    // colour.
                    if (commonValid)
                        control.BackColor = SystemColors.Window;
                    else
                        control.BackColor = Color.Red;

                    Type etl = control.GetType();
                    string es = etl.Name;

                    switch (es)
                    {
                        case "CheckBox":
                        case "RadioButton":
                            control.BackColor = SystemColors.Control;
                            break;
                    }
                    control.Enabled = commonEnabled;
                    control.Visible = commonVisible;
                }
                else
                {
                    if (firstValid != ((RbcsParameter)sender).CheckValue())
                        commonValid = false;
                    if (firstEnabled != ((RbcsParameter)sender).Enabled)
                        commonEnabled = false;
                    if (firstVisible != ((RbcsParameter)sender).Visible)
                        commonVisible = false;                   
                }
            }
        }

        /// <summary>
        /// блок параметров - описание объекта
        /// конструктор на параметрах - установка статуса контролла
        /// </summary>
        /// <param name="fControl">объект контролла</param>
        public void setControl(Control fControl)
        {
            // Only one control is kept. Calling this again rebinds the handler, but the earlier
            // control's event subscription stays in place.
            control = fControl;

            Type etl = fControl.GetType();
            string es = etl.Name;

            if (string.Compare(es, "RbcsWeldCombo") == 0)
                es = etl.BaseType.Name;

            switch (es)
            {
                case "TextBox":
                    textBox = (TextBox)fControl;
                    // Every keystroke raises TextChanged and writes the text to every bound
                    // parameter, so all of them end up holding the same value.
                    textBox.TextChanged += new EventHandler(OnTextBoxTextChanged);
                    break;
                case "NumericUpDown":
                    numericUpDown = (NumericUpDown)fControl;
                    numericUpDown.ValueChanged += new EventHandler(OnNumericUpDownValueChanged);
                    break;
                case "ComboBox":
                    comboBox = (ComboBox)fControl;
                    comboBox.TextChanged += new EventHandler(OnComboBoxTextChanged);
                    break;
                case "CheckBox":
                    checkBox = (CheckBox)fControl;
                    checkBox.CheckedChanged += new EventHandler(OnCheckBoxCheckedChanged);
                    break;
                case "RadioButton":
                    radioButton = (RadioButton)fControl;
                    radioButton.CheckedChanged += new EventHandler(OnRadioButtonCheckedChanged);
                    break;
            }
        }

        /// <summary>
        /// обработчик - изменение значения контрола
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void OnTextBoxTextChanged(Object sender, EventArgs e)
        {
            if (!updating)
            {
                updating = true;
                for (int i = 0; i < parameters.Count; i++)
                {
                    if (parameters[i].PType == RbcsParameterType.Numeric)
                    {
                        if (unitUtil.IsImperialUnitModeOn())
                        {
                            double nconv = 0;
                            // Host-parsed values within GardeTro.EqualPoint of 0 are snapped
                            // to 0. List items get no such snap.
                            unitUtil.String2Numeric(((TextBox)sender).Text, ref nconv, unitsType);
                            if (Math.Abs(nconv) < GardeTro.EqualPoint)
                                nconv = 0;
                            parameters[i].NumericValue = nconv;
                        }
                        else
                            parameters[i].TextValue = ((TextBox)sender).Text;
                    }
                    else
                    {
                        if (unitUtil.IsImperialUnitModeOn())
                        {
                            string stmp = ((TextBox)sender).Text;
                            // Imperial list input is split on the global separator and each
                            // trimmed item is converted by the host. This stores converted
                            // numbers, so the text box text and the parameter text may differ.
                            string[] ps = stmp.Split(GardeTro.ListSeparator);
                            double[] pv = new double[ps.Length];
                            for (int j = 0; j < ps.Length; j++)
                            {
                                double nconv = 0;
                                unitUtil.String2Numeric(ps[j].Trim(), ref nconv, unitsType);
                                pv[j] = nconv;
                            }
                            parameters[i].ListValue = pv;
                        }
                        else
                            parameters[i].TextValue = ((TextBox)sender).Text;
                    }
                }
                updating = false;
            }
        }

        /// <summary>
        /// обработчик - изменение значения контрола
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void OnNumericUpDownValueChanged(Object sender, EventArgs e)
        {
            if (!updating)
            {
                updating = true;
                for (int i = 0; i < parameters.Count; i++)
                {
                    // decimal.ToString uses the current culture, and the parameter parses it back
                    // through converter. Both have to agree on the decimal mark.
                    parameters[i].TextValue = ((NumericUpDown)sender).Value.ToString();
                }
                updating = false;
            }
        }

        /// <summary>
        /// обработчик - изменение значения контрола
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void OnComboBoxTextChanged(Object sender, EventArgs e)
        {
            if (!updating)
            {
                updating = true;
                for (int i = 0; i < parameters.Count; i++)
                {
                    if (parameters[i].PType == RbcsParameterType.Numeric)
                    {
                        if (unitUtil.IsImperialUnitModeOn())
                        {
                            double nconv = 0;
                            // Unlike the text box path, imperial combo input within EqualPoint
                            // of 0 is not snapped to 0.
                            unitUtil.String2Numeric(((ComboBox)sender).Text, ref nconv, unitsType);
                            parameters[i].NumericValue = nconv;
                        }
                        else
                            parameters[i].TextValue = ((ComboBox)sender).Text;
                    }
                    else
                        parameters[i].TextValue = ((ComboBox)sender).Text;
                }
                updating = false;
            }
        }

        /// <summary>
        /// обработчик - изменение значения контрола
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void OnCheckBoxCheckedChanged(Object sender, EventArgs e)
        {
            if (!updating)
            {
                updating = true;
                for (int i = 0; i < parameters.Count; i++)
                {
                    // The tri-state Indeterminate shown for mixed values is not separate here:
                    // CheckedChanged reports Checked as a bool, and that value is written to every
                    // parameter.
                    parameters[i].NumericValue = converter.ToDouble(((CheckBox)sender).Checked);
                }
                updating = false;
            }
        }

        /// <summary>
        /// обработчик - изменение значения контрола
        /// </summary>
        /// <param name="sender">источник события</param>
        /// <param name="e">аргументы</param>
        private void OnRadioButtonCheckedChanged(Object sender, EventArgs e)
        {
            if (!updating)
            {
                updating = true;
                for (int i = 0; i < parameters.Count; i++)
                {
                    parameters[i].NumericValue = converter.ToDouble(((RadioButton)sender).Checked);
                }
                updating = false;
            }
        }
    }
}
