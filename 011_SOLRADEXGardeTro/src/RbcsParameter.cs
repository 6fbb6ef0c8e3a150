using System;
using System.Collections.Generic;

namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// класс - описание параметров контроллов
    /// </summary>
    public class RbcsParameter
    {
        /// <summary>
        /// делегат - событие с списком
        /// </summary>
        public event EventHandler Change;

        /// <summary>
        /// событие - установка значения параметра
        /// </summary>
        internal event EventHandler ValueSet;
       
        /// <summary>
        /// делегат - событие с списком
        /// </summary>
        public event EventHandler StatChange;

        /// <summary>
        /// The static constructor is empty, and instance fields are set by their initializers
        /// before any constructor body runs.
        /// </summary>
        static RbcsParameter()
        {
        }

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// индекс
        /// </summary>
        private int index = 0;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// значение видимости
        /// </summary>
        private bool visible = true;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// значение доступности
        /// </summary>
        private bool enabled = true;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// максимальное значение параметра
        /// </summary>
        private double maxValue;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// тип ограничения на максимальное значение
        /// </summary>
        private bool maxEqual;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// активность ограничения на максимальное значение
        /// </summary>
        private bool maxEnable;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// минимальное значение
        /// </summary>
        private double minValue;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// тип ограничения на минимальное значение
        /// </summary>
        private bool minEqual;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// активность ограничения на минимальное значение
        /// </summary>
        private bool minEnable;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// массив исключений
        /// </summary>
        private double[] arrValue = new double[0];

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// тип ограничения на массив исключений
        /// </summary>
        private bool arrEqual;

        /// <summary>
        /// параметры инициализации - закрытый параметр класса
        /// активность ограничения на массив исключений
        /// </summary>
        private bool arrEnable;

        /// <summary>
        /// локальное значение разделителя списка для конкретного параметра
        /// </summary>
        private char listSeparator = GardeTro.ListSeparator;
                
        /// <summary>
        /// конвертер значений
        /// </summary>
        private RbcsConvert converter = new RbcsConvert();

        /// <summary>
        /// семейство контроллов для семейства профилей
        /// </summary>
        private string familyCattegory = "Profile";

        /// <summary>
        /// рабочие значения - текстовое значение параметра
        /// </summary>
        private string textValue;

        /// <summary>
        /// рабочие значения - числовое значение параметра
        /// </summary>
        private double numericValue;

        /// <summary>
        /// рабочие значения - логическое значение параметра
        /// </summary>
        private bool boolValue;

        /// <summary>
        /// параметры инициализации - тип параметра
        /// </summary>
        private RbcsParameterType pType;

        /// <summary>
        /// параметры инициализации - дополнительный тип параметра
        /// </summary>
        private RbcsParameterComboType comboType;

        /// <summary>
        /// параметры инициализации - фильтр для списка сечений
        /// </summary>
        private int[] profileSectionFiltr;

        /// <summary>
        /// параметры инициализации - конструктор
        /// </summary>
        /// <param name="idx">индекс параметра в массиве значений</param>
        /// <param name="ptype">тип параметра</param>
        public RbcsParameter(int idx, RbcsParameterType ptype)
        {
            // The index is the parameter's slot in the caller's value array. It is only stored
            // here; nothing in this class reads the array.
            index = idx;
            PType = ptype;
        }

        /// <summary>
        /// параметры инициализации - конструктор
        /// </summary>
        /// <param name="idx">индекс параметра в массиве значений</param>
        /// <param name="ptype">тип параметра</param>
        /// <param name="ctype">дополнительный тип параметра</param>
        public RbcsParameter(int idx, RbcsParameterType ptype, RbcsParameterComboType ctype)
        {
            // Passing ComboType lets the handler pick how a ComboBox finds its item: by text for
            // Material, Family and ProfileSection, by position for Welding, and as plain text for
            // any other combo type.
            index = idx;
            PType = ptype;
            ComboType = ctype;            
        }

        /// <summary>
        /// перегрузка конструктора
        /// </summary>
        /// <param name="idx">индекс параметра в массиве значений</param>
        /// <param name="ptype">тип параметра</param>
        /// <param name="ctype">дополнительный тип параметра</param>
        /// <param name="profilesectionfiltr">дополнительный фильтр для списка сечений</param>
        public RbcsParameter(int idx, RbcsParameterType ptype, RbcsParameterComboType ctype, int[] profilesectionfiltr)
        {
            // The filter array is kept by reference, so later changes to the caller's array show
            // through ProfileSectionFiltr.
            index = idx;
            PType = ptype;
            ComboType = ctype;
            profileSectionFiltr = profilesectionfiltr;
        }

        /// <summary>
        /// перегрузка конструктора
        /// </summary>
        /// <param name="param">объект параметра</param>
        public RbcsParameter(RbcsParameter param)
        {
            // This copies the type, combo type, filter and family category, but not the values,
            // limits, visibility or subscribers. The new parameter starts with null text, visible
            // and enabled, and with every limit off.
            index = param.Index;
            PType = param.PType;
            ComboType = param.ComboType;
            profileSectionFiltr = param.ProfileSectionFiltr;
            familyCattegory = param.FamilyCattegory;
        }

        /// <summary>
        /// перегрузка конструктора
        /// </summary>
        /// <param name="idx">индекс параметра в массиве значений</param>
        /// <param name="ptype">тип параметра</param>
        /// <param name="ctype">дополнительный тип параметра</param>
        /// <param name="familycattegory">дополнительный фильтр для типа значений семейство профилей/сечение</param>
        public RbcsParameter(int idx, RbcsParameterType ptype, RbcsParameterComboType ctype, string familycattegory)
        {
            // The family category replaces the default "Profile" that the field initializer sets.
            index = idx;
            PType = ptype;
            ComboType = ctype;
            familyCattegory = familycattegory;
        }

        /// <summary>
        /// параметры инициализации - семейство контроллов
        /// </summary>
        public string FamilyCattegory
        {
            get { return familyCattegory; }
        }

        /// <summary>
        /// параметры инициализации - фильтр для контроллов типа семейство профилей/сечение
        /// </summary>
        public int[] ProfileSectionFiltr
        {
            get { return profileSectionFiltr; }
        }
        //рабочие значения - общие параметры класса

        /// <summary>
        /// параметры инициализации - текущий тип значения
        /// </summary>
        public RbcsParameterType PType
        {
            get
            {
                return pType;
            }
            set
            {
                pType = value;
            }
        }

        /// <summary>
        /// параметры инициализации - текущий дополнительный тип значения
        /// </summary>
        public RbcsParameterComboType ComboType
        {
            get
            {
                return comboType;
            }
            set
            {
                comboType = value;
            }
        }

        /// <summary>
        /// параметры инициализации - параметр видимости контроллов
        /// </summary>
        public bool Visible
        {
            get
            {
                return visible;
            }
            set
            {
                // Every setter of visibility, enabled state or limits raises StatChange, so the
                // handler recolours the control and shows or hides it. Setting several limits in a
                // row raises one event per assignment.
                visible = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - параметр доступности контроллов
        /// </summary>
        public bool Enabled
        {
            get
            {
                return enabled;
            }
            set
            {
                enabled = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - максимальное значение
        /// </summary>
        public double MaxValue
        {
            get
            {
                return maxValue;
            }
            set
            {
                maxValue = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - статус ограничений
        /// </summary>
        public bool MaxEqual
        {
            get
            {
                return maxEqual;
            }
            set
            {
                maxEqual = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - статус ограничений
        /// </summary>
        public bool MaxEnable
        {
            get
            {
                return maxEnable;
            }
            set
            {
                maxEnable = value;
                if (StatChange != null)
                    StatChange(this, new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - минимальное значение
        /// </summary>
        public double MinValue
        {
            get
            {
                return minValue;
            }
            set
            {
                minValue = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - статус ограничений
        /// </summary>
        public bool MinEqual
        {
            get
            {
                return minEqual;
            }
            set
            {
                minEqual = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - статус ограничений
        /// </summary>
        public bool MinEnable
        {
            get
            {
                return minEnable;
            }
            set
            {
                minEnable = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - значения массива исключений
        /// </summary>
        public double[] ArrValue
        {
            // The array is stored by reference. Changing its elements afterwards raises no
            // StatChange, so the control is not re-checked until another setter fires.
            get
            {
                return arrValue;
            }
            set
            {
                arrValue = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }



        /// <summary>
        /// параметры инициализации - статус ограничений
        /// </summary>
        public bool ArrEqual
        {
            get
            {
                return arrEqual;
            }
            set
            {
                arrEqual = value;
                if (StatChange != null)
                    StatChange(this,new EventArgs());
            }
        }

        /// <summary>
        /// параметры инициализации - статус ограничений
        /// </summary>
        public bool ArrEnable
        {
            get
            {
                return arrEnable;
            }
            set
            {
                arrEnable = value;
                if (StatChange != null)
                    StatChange(this, new EventArgs());
            }
        }

        /// <summary>
        /// рабочие значения - параметр индекса в массиве объектов
        /// </summary>
        public int Index
        {
            get
            {
                return index;
            }
            set
            {
                index = value;
            }
        }

        /// <summary>
        /// рабочие значения - текущее значение параметра
        /// </summary>
        public string TextValue
        {
            get
            {
                // A Numeric value is rounded to GardeTro.UniPrec digits only for display; the
                // stored number keeps full precision. A List value is returned as the raw
                // separated text, not rebuilt from numbers.
                if (pType == RbcsParameterType.Numeric)
                    return converter.ToString(System.Math.Round(numericValue, GardeTro.UniPrec));
                else if (pType == RbcsParameterType.List)
                    return textValue;
                else if (pType == RbcsParameterType.Bool)
                    return converter.ToString(boolValue);
                else
                    return textValue;
            }
            set
            {
                // All three stored forms are refreshed from one string, so a parameter can be read
                // in any form whatever its type.
                textValue = value;
                numericValue = converter.ToDouble(value);
                boolValue = converter.ToBoolean(value);
                // HideParameterEvents silences only the public Change event. ValueSet and
                // StatChange still fire, so a bound control keeps following the value while
                // listeners outside the class stay quiet.
                if (!GardeTro.HideParameterEvents)
                    if (Change != null)
                        Change(this, new EventArgs());
                if (ValueSet != null)
                    ValueSet(this, new EventArgs());
                if (StatChange != null)
                    StatChange(this, new EventArgs());
            }
        }

        /// <summary>
        /// рабочие значения - текущее значение параметра
        /// </summary>
        public double NumericValue
        {
            get
            {
                // A Numeric parameter re-parses its text on each read instead of returning the
                // stored number. A value set through NumericValue therefore comes back after the
                // round trip through converter.ToString.
                if (pType == RbcsParameterType.Numeric)
                    return converter.ToDouble(textValue);
                else if (pType == RbcsParameterType.List)
                {
                    // A List value reads as the sum of its items; for example "10;20;30" gives 60
                    // if ';' is the separator. This getter also writes that sum back into
                    // numericValue, so reading has a side effect. Reading it while textValue is
                    // null throws.
                    string[] ps = textValue.Split(listSeparator);
                    double mi = 0;
                    for (int i = 0; i < ps.Length; i++)
                    {
                        mi += converter.ToDouble(ps[i]);
                    }
                    numericValue = mi;
                }
                else if (pType == RbcsParameterType.Bool)
                    return converter.ToDouble(boolValue);
                return numericValue;
            }
            set
            {
                // The text is rebuilt from the number, so setting NumericValue replaces any list
                // text or other text formatting that was held before.
                textValue = converter.ToString(value);
                numericValue = value;
                boolValue = converter.ToBoolean(value);
                if (!GardeTro.HideParameterEvents)
                    if (Change != null)
                        Change(this, new EventArgs());
                if (ValueSet != null)
                    ValueSet(this, new EventArgs());
                if (StatChange != null)
                    StatChange(this, new EventArgs());
            }
        }

        /// <summary>
        /// рабочие значения - текущее значение параметра списка
        /// </summary>
        public double[] ListValue
        {
            get
            {
                string[] ps = textValue.Split(listSeparator);
                double[] pv = new double[ps.Length];
                for (int i = 0; i < ps.Length; i++)
                {
                    pv[i] = converter.ToDouble(ps[i]);
                }
                return pv;
            }
            set
            {
                // An empty array leaves the text empty. For example {10, 20} gives "10" +
                // separator + "20".
                string st = "";
                for (int i = 0; i < value.Length; i++)
                {
                    if (i == 0)
                    {
                        st = converter.ToString(value[i]);
                    }
                    else
                    {
                        st += (listSeparator + converter.ToString(value[i]));
                    }
                }
                // Only textValue is updated here; numericValue and boolValue keep their old
                // values. A List parameter recomputes its number on the next NumericValue read.
                textValue = st;
                if (!GardeTro.HideParameterEvents)
                    if (Change != null)
                        Change(this, new EventArgs());
                if (ValueSet != null)
                    ValueSet(this, new EventArgs());
                if (StatChange != null)
                    StatChange(this, new EventArgs());
            }
        }

        /// <summary>
        /// метод - проверка значения параметра в зависимости от статуса ограничений
        /// </summary>
        /// <returns>статус параметра</returns>
        public bool CheckValue()
        {
            // The value counts as valid unless a rule below fails. Parameters that are neither
            // List nor Numeric always pass.
            bool bs = true;
            if (pType == RbcsParameterType.List)
            {
                // A list is valid only if every item parses with double.TryParse, which uses the
                // current culture. The min, max and exception-array limits are not applied to
                // lists, and an empty item after a trailing separator makes the list invalid, as
                // does a value never set, read as empty.
                string[] ps = (textValue ?? "").Split(listSeparator);
                double pd;
                foreach (string ss in ps)
                {                    
                    if (!double.TryParse(ss, out pd))
                        bs = false;
                }
            }
            else
            {
                if (pType == RbcsParameterType.Numeric)
                {
                    if (minEnable)
                    {
                        // When minEqual is set, the bound itself is rejected: with minValue 0, a
                        // value of 0 fails. Without it, 0 passes.
                        if (minEqual)
                        {
                            if (numericValue <= minValue)
                                bs = false;
                        }
                        else
                        {
                            if (numericValue < minValue)
                                bs = false;
                        }
                    }

                    if (maxEnable)
                    {
                        // maxEqual works the same way as minEqual: when set, a value equal to
                        // maxValue fails.
                        if (maxEqual)
                        {
                            if (numericValue >= maxValue)
                                bs = false;
                        }
                        else
                        {
                            if (numericValue > maxValue)
                                bs = false;
                        }
                    }

                    if (arrEnable)
                    {
                        // When arrEqual is set, the value must equal at least one element of the
                        // array. Otherwise the array is a
                        // list of forbidden values. Both tests use exact floating-point equality.
                        if (arrEqual)
                        {
                            bool found = false;
                            for (int i = 0; i < arrValue.Length; i++)
                            {
                                if (numericValue == arrValue[i])
                                    found = true;
                            }
                            if (!found && arrValue.Length > 0)
                                bs = false;
                        }
                        else
                        {
                            for (int i = 0; i < arrValue.Length; i++)
                            {
                                if (numericValue == arrValue[i])
                                    bs = false;
                            }
                        }
                    }
                }
            }
            return bs;
        }
    }
}
