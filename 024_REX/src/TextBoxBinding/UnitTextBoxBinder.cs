using System;
using System.Windows.Forms;
using System.Drawing;

using Autodesk.REX.Common;
using REX.Common;
using Localization;

namespace TextBoxBinding
{
    /// <summary>
    /// Управляет полями
    /// </summary>
    class UnitTextBoxBinder
    {
        /// <summary>
        /// Receives the field's index in the binder and its current text.
        /// </summary>
        public delegate void InputHandler(object sender, int indexList, string str);
        public delegate void EntryLeftHandler(object sender, int indexList);

// --------------------- Переменные -----------------------------------------------

        private InputHandler GotFile_;                                 // событие некорректного ввода
        private InputHandler TextChangedFile_;                         // событие корректного ввода
        private EntryLeftHandler LostFocusIndex_;                      // событие выхода с ввода данных

        /// <summary>
        /// Can only be zero or positive. Count reports this value, while Shk checks the real array
        /// bounds.
        /// </summary>
        private int CountTexBox_;                                      // кол-во строк с вводом

        /// <summary>
        /// Passed to every I2D/D2I call, so all fields convert units the same way.
        /// </summary>
        private REXInterfaceType eREXTypeUnits = REXInterfaceType.WindowedRex;      // тип представления величин

        private REXExtension extension_;
        /// <summary>
        /// Rows makes every field numeric (NumericValue is used) and Columns makes it plain text
        /// (TextValue is used). The Get/Set pairs for one mode return 0, "" or false in the other
        /// mode.
        /// </summary>
        private RowColumnOrder TypeDataBox_;

        private class BoundEntry
        {
            /// <summary>
            /// As filled by RegisterTextBox and SetBounds, Minimum holds the upper limit and
            /// Maximum the lower one. TestBox reads them the same way.
            /// </summary>
            public double Minimum, Maximum;
            public bool HasMinimum, HasMaximum;                       // ограничения
            public TextBox InputBox;                                  // строка с вводом
            // Real
            public double NumericValue;                               // Величина
            public string Units;                                      // размерность
            public int Precision;                                     // кол-во знаков для записи
            // File
            public string TextValue;
        }

        /// <summary>
        /// Stays at two empty slots when the constructor gets a count of zero or less. Shk still
        /// accepts indices 0 and 1 in that case.
        /// </summary>
        private BoundEntry[] OptionsForTexBox = new BoundEntry[2];

        private System.Globalization.NumberFormatInfo nfi;

        /// <summary>
        /// Set while code writes InputBox.Text, so the TextChanged handler ignores that write and
        /// does not validate or raise events for it.
        /// </summary>
        private bool blEvent = false;

//---------------------- Конструктор ---------------------------------------------

        /// <summary>
        /// Инициализация класса
        /// </summary>
        /// <param name="CountTexBox">по кол-ву полей в форме</param>
        /// <param name="TypeDataBox">тип данных</param>
        public UnitTextBoxBinder(REXExtension extension, int CountTexBox, RowColumnOrder TypeDataBox)
        {
            extension_ = extension;

            // A negative count is clamped to 0, and then no array is allocated.
            this.CountTexBox_ = CountTexBox > 0 ? CountTexBox : 0;

            if (this.CountTexBox_ > 0)
            {
                TypeDataBox_ = TypeDataBox;
                OptionsForTexBox = new BoundEntry[this.CountTexBox_];
            }

            // The UI culture's decimal separator is used both by ComaToPoint and by
            // double.TryParse in TestBox.
            nfi = Localization.CultureResources.GetSystemUiCulture().NumberFormat;
        }

//-------------------------- Свойства --------------------------------------------

        /// <summary>
        /// Событие некорректного ввода данных
        /// </summary>
        public event InputHandler InvalidInput
        {
            add
            {
                this.GotFile_ += new InputHandler(value);
            }
            remove
            {
                this.GotFile_ -= new InputHandler(value);
            }

        }

        /// <summary>
        ///  Событие корректного ввода данных
        /// </summary>
        public event InputHandler ValidInput
        {
            add
            {
                this.TextChangedFile_ += new InputHandler(value);
            }
            remove
            {
                this.TextChangedFile_ -= new InputHandler(value);
            }
        }

        /// <summary>
        /// Событие выхода из контрола с вводом
        /// </summary>
        public event EntryLeftHandler EntryLeft
        {
            add
            {
                this.LostFocusIndex_ += new EntryLeftHandler(value);
            }
            remove
            {
                this.LostFocusIndex_ -= new EntryLeftHandler(value);
            }
        }

        /// <summary>
        /// Кол-во контролов
        /// </summary>
        public int Count
        {
            get { return CountTexBox_; }
        }

//---------------------- Добавление полей ввода -----------------------------------

        /// <summary>
        /// Инициализация поля с вводом размерных величин
        /// </summary>
        /// <param name="index">Номер по порядку в массиве</param>
        /// <param name="texbox">Номер поля в форме</param>
        /// <param name="bMax">Использование максимума</param>
        /// <param name="RealNum_Max">Величина максимума</param>
        /// <param name="bMin">Использование минимума</param>
        /// <param name="RealNum_Min">Величина минимума</param>
        public bool RegisterBounded(int index, TextBox texbox, bool bMax, double RealNum_Max, bool bMin, double RealNum_Min)
        {
            return RegisterTextBox(index, texbox, bMax, RealNum_Max, bMin, RealNum_Min, "", 0);
        }

        /// <summary>
        /// Инициализация поля с вводом размерных величин
        /// </summary>
        /// <param name="index">Номер по порядку в массиве</param>
        /// <param name="texbox">Номер поля в форме</param>
        /// <param name="bMax">Использование максимума</param>
        /// <param name="RealNum_Max">Величина максимума</param>
        /// <param name="bMin">Использование минимума</param>
        /// <param name="RealNum_Min">Величина минимума</param>
        /// <param name="strUnits">размерность</param>
        /// <param name="format">Формат вывода</param>
        public bool RegisterTextBox(int index, TextBox texbox, bool bMax, double RealNum_Max, bool bMin, double RealNum_Min, string strUnits, int format)
        {
            // Registering an index again adds a second set of handlers to the box and replaces the
            // slot's limits.
            if (Shk(index))
            {
                texbox.GotFocus += new EventHandler(TexBox_Proverka);                            // делегаты проверки поля при получении фокуса
                texbox.LostFocus += new EventHandler(TexBox_LostFocus);                          // делегаты завершения редактирования поля
                texbox.TextChanged += new EventHandler(TexBox_ProProv);                          // делегаты проверки поля при вводе
                texbox.PreviewKeyDown += new PreviewKeyDownEventHandler(TexBox_KeyDown);         // делегаты проверки поля при вводе

                OptionsForTexBox[index] = new BoundEntry();
                // The upper limit goes into Minimum and its flag into HasMinimum. The lower limit
                // goes into Maximum and HasMaximum. TestBox depends on this pairing.
                OptionsForTexBox[index].Minimum = RealNum_Max;                                   // максимум
                OptionsForTexBox[index].Maximum = RealNum_Min;                                   // минимум
                OptionsForTexBox[index].HasMinimum = bMax;                                       // флаг ограничения RealNum_Max
                OptionsForTexBox[index].HasMaximum = bMin;                                       // флаг ограничения RealNum_Min

                OptionsForTexBox[index].InputBox = texbox;
                OptionsForTexBox[index].Precision = format;
                OptionsForTexBox[index].Units = strUnits;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Инициализация поля с размерностью без ограничений
        /// </summary>
        /// <param name="index">Номер по порядку в массиве</param>
        /// <param name="texbox">Номер поля в форме</param>
        /// <param name="strUnits">размерность</param>
        /// <param name="format">Формат вывода</param>
        public bool RegisterWithUnit(int index, TextBox texbox, string strUnits, int format)
        {
            return RegisterTextBox(index, texbox, false, 0, false, 0, strUnits, format);
        }

        /// <summary>
        /// Инициализация одного поля без проверок
        /// </summary>
        /// <param name="index">Номер по порядку в массиве</param>
        /// <param name="texbox">Номер поля в форме</param>
        public bool Register(int index, TextBox texbox)
        {
            return RegisterBounded(index, texbox, false, 0, false, 0);
        }

//---------------------- Меняем ограничения на поле с типом данных Real ------------

        /// <summary>
        /// Изменяет ограничения у заполненного поля
        /// </summary>
        /// <param name="index">номер по порядку</param>
        /// <param name="bFlag">использовать ограничение</param>
        /// <param name="dChange">чем менять (300.0)</param>
        /// <param name="bMinMax">мин или макс (True - макс)</param>
        public bool SetBound(int index, bool bFlag, double dChange, bool bMinMax)
        {
            if (Shk(index))
            {
                // true changes the upper limit, which is kept in Minimum and HasMinimum.
                if (bMinMax)
                {
                    OptionsForTexBox[index].Minimum = dChange;
                    OptionsForTexBox[index].HasMinimum = bFlag;
                }
                else
                {
                    OptionsForTexBox[index].Maximum = dChange;
                    OptionsForTexBox[index].HasMaximum = bFlag;
                }
                return true;
            }
            return false;
        }
        public bool SetBounds(int index, bool bFlagMax, double dMax, bool bFlagMin, double dMin)
        {
            if (Shk(index))
            {
                // Same pairing as RegisterTextBox: dMax goes into Minimum and dMin into Maximum.
                OptionsForTexBox[index].Minimum = dMax;
                OptionsForTexBox[index].HasMinimum = bFlagMax;
                OptionsForTexBox[index].Maximum = dMin;
                OptionsForTexBox[index].HasMaximum = bFlagMin;
                return true;
            }
            return false;
        }
//--------------------- Работа с длинами -------------------------------------------

        /// <summary>
        /// Возвращает внутреннее значение поля
        /// </summary>
        /// <param name="index">номер по порядку</param>
        public double GetNumericValue(int index)
        {
            // Returns the stored internal value, not the text. It returns 0 for a bad index or a
            // text binder, which looks the same as a real zero.
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Rows)
                    return OptionsForTexBox[index].NumericValue;
            return 0;
        }

        /// <summary>
        /// Возвращает значение поля
        /// </summary>
        /// <param name="index">номер по порядку</param>
        public double GetDisplayValue(int index)
        {
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Rows)
                {
                    return extension_.Units.I2D(OptionsForTexBox[index].NumericValue, OptionsForTexBox[index].Units, OptionsForTexBox[index].Precision, eREXTypeUnits);
                }
            return 0;
        }

        public string GetStringValue(int index)
        {
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Columns)
                    return OptionsForTexBox[index].TextValue;
            return "";
        }

        public string GetText(int index)
        {
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Columns)
                    return OptionsForTexBox[index].TextValue;
            return "";
        }

        /// <summary>
        /// Установить внутреннее значение в поле (double)
        /// </summary>
        /// <param name="index">номер поля</param>
        /// <param name="RealNum">значение</param>
        public bool SetDisplayValue(int index, double RealNum)
        {
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Rows)
                {
                    // Guards the Text assignment below so TextChanged does not validate it again.
                    blEvent = true;

                    // RealNum is taken as an internal value. It is stored unchanged, and only the
                    // text shows the display conversion.
                    OptionsForTexBox[index].NumericValue = RealNum;

                    RealNum = extension_.Units.I2D(RealNum, OptionsForTexBox[index].Units, OptionsForTexBox[index].Precision, eREXTypeUnits);

                    OptionsForTexBox[index].InputBox.Text = extension_.Units.FormatDisplayValue(OptionsForTexBox[index].Units, RealNum);

                    blEvent = false;

                    return true;
                }

            return false;
        }

        /// <summary>
        /// Установить значение в поле (double)
        /// </summary>
        /// <param name="index">номер поля</param>
        /// <param name="RealNum">значение</param>
        public bool SetNumericValue(int index, double RealNum)
        {
            // Real
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Rows)
                {
                    blEvent = true;

                    // RealNum is taken as a display value. It is converted to internal units for
                    // storage and shown as given.
                    OptionsForTexBox[index].NumericValue = extension_.Units.D2I(RealNum, OptionsForTexBox[index].Units, OptionsForTexBox[index].Precision, eREXTypeUnits);

                    OptionsForTexBox[index].InputBox.Text = extension_.Units.FormatDisplayValue(OptionsForTexBox[index].Units, RealNum);

                    blEvent = false;

                    return true;
                }

            return false;
        }

        /// <summary>
        /// Устанавливает строку в поле (Строка)
        /// </summary>
        /// <param name="index">номер поля</param>
        /// <param name="str">значение</param>
        public bool SetStringValue(int index, string str)
        {
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Columns)
                {
                    blEvent = true;

                    OptionsForTexBox[index].TextValue = str;
                    OptionsForTexBox[index].InputBox.Text = str;

                    blEvent = false;

                    return true;
                }
            return false;
        }

        /// <summary>
        /// Устанавливает строку в поле (Строка)
        /// </summary>
        /// <param name="index">номер поля</param>
        /// <param name="str">значение</param>
        public bool SetText(int index, string str)
        {
            if (Shk(index))
                if (TypeDataBox_ == RowColumnOrder.Columns)
                {
                    blEvent = true;

                    OptionsForTexBox[index].TextValue = str;
                    OptionsForTexBox[index].InputBox.Text = str;

                    blEvent = false;

                    return true;
                }
            return false;
        }

        /// <summary>
        /// Очищает текст поля
        /// </summary>
        /// <param name="index">номер поля</param>
        public void ClearText(int index)
        {
            if (Shk(index))
            {
                blEvent = true;
                OptionsForTexBox[index].InputBox.Text = "";
                blEvent = false;
            }
        }

        /// <summary>
        /// Поиск индекса по контролу в массиве
        /// </summary>
        /// <param name="texBox">сам контрол</param>
        public int IndexOf(System.Windows.Forms.TextBox texBox)
        {
            // Every slot below Count must be registered first, because each slot's InputBox is
            // read. Boxes are matched by Name, so two boxes with the same Name resolve to the
            // first slot.
            for (int i = 0; i < CountTexBox_; i++)
            {
                TextBox d = this.OptionsForTexBox[i].InputBox;
                if (texBox.Name.CompareTo(d.Name) == 0)
                    return i;
            }
            return -1;
        }

//-------------------------- Делегаты ----------------------------------------------

        /// <summary>
        /// Делегат ввода информации в поле
        /// </summary>
        private void TexBox_ProProv(Object sender, EventArgs e)
        {
            // Skips text changes made by the binder itself. The flag is also set during
            // validation, so handlers that change text do not start a nested validation.
            if (!blEvent)
            {
                blEvent = true;
                TextBox texBox = (TextBox)sender;
                int i = IndexOf(texBox);
                if (0 <= i)
                {
                    // InvalidInput gets the raw text. ValidInput fires only after TestBox has
                    // stored the parsed value.
                    if (!TestBox(i))
                    {
                        if (this.GotFile_ != null)
                            this.GotFile_(sender, i, texBox.Text);
                    }
                    else if (this.TextChangedFile_ != null)
                    {
                        // события в форме при вводе информации
                        this.TextChangedFile_(sender, i, texBox.Text);
                    }
                }
                blEvent = false;
            }
        }

        /// <summary>
        /// Делегат выхода из поля
        /// </summary>
        private void TexBox_LostFocus(Object sender, EventArgs e)
        {
            TextBox texBox = (TextBox)sender;
            int i = IndexOf(texBox);
            if (0 <= i)
            {
                // Rewrites the field from its stored value. After invalid input this brings back
                // the last accepted value.
                UpDateAll(i);

                if (this.LostFocusIndex_ != null)
                    this.LostFocusIndex_(sender, i);
            }
        }

        /// <summary>
        /// Проверочный делегат
        /// </summary>
        private void TexBox_KeyDown(Object sender, PreviewKeyDownEventArgs e)
        {
            // Enter does the same as leaving the field: it reformats the text and raises
            // EntryLeft, but focus stays in the box.
            if (e.KeyCode == Keys.Enter)
            {
                TexBox_LostFocus(sender, e);
            }
        }

        /// <summary>
        /// Делегат входа в поле
        /// </summary>
        private void TexBox_Proverka(Object sender, EventArgs e)
        {
            TextBox texBox = (TextBox)sender;
            int i = IndexOf(texBox);
            if (0 <= i)
            {
                // Turns the field green on entry, before any text is checked.
                ProverkaColor(i);
            }
        }

//----------------------- Проверяет доступ --------------------------------------------

        /// <summary>
        /// Проврка. Есть текущий индекс в списке или нет
        /// </summary>
        private bool Shk(int index)
        {
            if ((index >= OptionsForTexBox.GetLowerBound(0)) && (index <= OptionsForTexBox.GetUpperBound(0)))
            {
                return true;
            }
            return false;
        }

//--------------------- Проверка поля на корректность ввода -------------------------------

        /// <summary>
        /// Проверяет поле на корректность ввода
        /// </summary>
        /// <param name="index">номер поля</param>
        private bool TestBox(int index)
        {
            TextBox texBox = OptionsForTexBox[index].InputBox;
            string str = texBox.Text;
            bool[] VozWer = new bool[2]; VozWer[0] = false; VozWer[1] = false;

            if (TypeDataBox_ == RowColumnOrder.Rows)
            {
                // Both ',' and '.' become the culture separator, so "12.5" and "12,5" parse the
                // same way, and a thousands separator cannot be typed.
                str = ComaToPoint(str);

                if ((double.TryParse(str, System.Globalization.NumberStyles.Number, nfi, out double RealNum)))
                {
                    // Limits are compared in internal units, so SetBound values must be internal
                    // values too.
                    RealNum = extension_.Units.D2I(RealNum, OptionsForTexBox[index].Units, OptionsForTexBox[index].Precision, eREXTypeUnits);

                    if (OptionsForTexBox[index].HasMinimum)                              // если ограничен доступ
                    {
                        // The value passes when it is at or below the upper limit kept in Minimum.
                        // The bound is inclusive.
                        if (RealNum <= OptionsForTexBox[index].Minimum)                  // если внутри - все ок
                            VozWer[0] = true;
                    }
                    else
                        VozWer[0] = true;

                    if (OptionsForTexBox[index].HasMaximum)
                    {
                        // The value passes when it is at or above the lower limit kept in Maximum.
                        if (RealNum >= OptionsForTexBox[index].Maximum)
                            VozWer[1] = true;
                    }
                    else
                        VozWer[1] = true;

                    if ((VozWer[0]) && (VozWer[1]))
                    {
                        // Invalid or out-of-range input leaves the last valid NumericValue
                        // unchanged.
                        OptionsForTexBox[index].NumericValue = RealNum;
                    }
                }
            }
            else
            {
                // Text fields are always accepted and stored as typed.
                VozWer[0] = true;
                VozWer[1] = true;
                OptionsForTexBox[index].TextValue = str;
            }

            if ((VozWer[0]) && (VozWer[1]))
            {
                // The colour changes only on enabled boxes, so disabled ones keep their system
                // look.
                if (texBox.Enabled)
                    texBox.BackColor = Color.FromArgb(0, 255, 0);
                return true;
            }
            else
            {
                if (texBox.Enabled)
                    texBox.BackColor = Color.FromArgb(255, 0, 0);
                return false;
            }
        }

//-------------------------- Показать корректность ввода ---------------------------------

        /// <summary>
        /// Показать корректность ввода
        /// </summary>
        /// <param name="index">номер поля</param>
        private void ProverkaColor(int index)
        {
            TextBox texBox = OptionsForTexBox[index].InputBox;

            if (texBox.Enabled)
                texBox.BackColor = Color.FromArgb(0, 255, 0);
        }

//------------------------ Обновление всего листа -----------------------------------------

        /// <summary>
        /// Обновление параметров после выхода с ввода данных
        /// </summary>
        /// <param name="index">номер поля</param>
        private void UpDateAll(int index)
        {
            #region Прокручиваем весь список на изменение цветов на белый

            // Resets every registered field, not just the one left, so a red mark left on another
            // field is cleared as well.
            for (int i = this.OptionsForTexBox.GetLowerBound(0); i <= this.OptionsForTexBox.GetUpperBound(0); i++)
            {
                TextBox texBox = this.OptionsForTexBox[i].InputBox;
                if (texBox.Enabled)
                    texBox.BackColor = SystemColors.Window;
            }
            #endregion

            UpdateText(index);
        }

//----------------------- Обновить конкретное поле с вводом -------------------------------

        /// <summary>
        /// Выводит значение вводимого поля 
        /// </summary>
        /// <param name="index">номер поля</param>
        private void UpdateText(int index)
        {
            // Text fields are left as typed. Only numeric fields are reformatted.
            if (TypeDataBox_ == RowColumnOrder.Rows)
            {
                blEvent = true;

                double p = extension_.Units.I2D(OptionsForTexBox[index].NumericValue, OptionsForTexBox[index].Units, OptionsForTexBox[index].Precision, eREXTypeUnits);

                OptionsForTexBox[index].InputBox.Text = 
                    extension_.Units.FormatDisplayValue(OptionsForTexBox[index].Units, p);

                blEvent = false;
            }
        }

//-------------------------- Замена , на . для дальнейшего перевода -----------------
        
        /// <summary>
        /// Замена , на . для дальнейшего перевода
        /// </summary>
        /// <param name="str">что преобразовываем</param>
        private string ComaToPoint(string str)
        {
            string strRetr = "";
            for (int i = 0; i < str.Length; i++)
            {
                string d = str.Substring(i, 1);

                if (","==d || "."==d)
                {
                   // For example, with "," as separator, "1.5" becomes "1,5".
                   d = nfi.NumberDecimalSeparator;
                }

                strRetr = strRetr.Insert(strRetr.Length, d);
            }
            return strRetr;
        }
    }
}
