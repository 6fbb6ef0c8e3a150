using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Engine.Controls;
using static REX.Common.REXUnits;
using REX.Common.Geometry;
using REX.Reinforcement.ReinfAreas.CalculationPoints;
using REX.DReinfColumn.Resources.Strings;
using System.Text.RegularExpressions;

namespace REX.DReinfColumn.Resources.Dialogs
{
    public class UserControlReinfAreas : REXExtensionControl
    {
        #region Constants

        /// <summary>
        /// Color of text when the areas cannot be compared
        /// </summary>
        private static System.Drawing.Color _defaultColor;

        /// <summary>
        /// Color of text when the provided area is smaller than the required area
        /// </summary>
        private static System.Drawing.Color _errorColor;

        /// <summary>
        /// Color of text when the provided area is greater than, or equal to the required area
        /// </summary>
        private static System.Drawing.Color _goodDesignColor;
        #endregion

        #region Class members

        /// <summary>
        /// The table that contains the headers of the dgvAreaReinf columns 
        /// </summary>
        private List<ColumnDefinition> m_columnInfoTable = new List<ColumnDefinition>();

        /// <summary>
        /// various Data of current section
        /// </summary>
        private ReinforcedColumn.ColumnReinforcementData m_currentSection;

        /// <summary>
        /// The correct depth of the section in current units
        /// </summary>
        private double m_correctDepth;

        /// <summary>
        /// The class responsible for generating the headers and fill the data in 
        /// the cells, according to the sect type.
        /// </summary>
        private dataManager m_dataHandler;

        /// <summary>
        /// The ReinfArea objects received from the rebar extension
        /// </summary>
        private List<ReinfArea> m_reinfAreasCollect;
        #endregion

        #region Const values
        /// <summary>
        /// This is the upper bound for every area column and for ebArea, in base units squared.
        /// </summary>
        private const double maxArea = 10000000; // [insUnit]^2
        private const int _defaultNumOfAreasPerSide = 10;
        /// <summary>
        /// This is the upper limit accepted by ebPosNum for the generated row count.
        /// </summary>
        private const int _maxNumofAreasPerSide = 1000;
        #endregion

        #region construction/destruction
        /// <summary>
        /// Constructor - Creates a new UserControlReinfAreas instance.
        /// </summary>
        /// <param name="ext"></param>
        public UserControlReinfAreas(REX.Common.REXExtension ext)
        : base(ext)
        {
            InitializeComponent();
            m_correctDepth = 0.0;
            m_reinfAreasCollect = null;
        }

        /// <summary>
        /// static constructor
        /// </summary>
        static UserControlReinfAreas()
        {
            _defaultColor = System.Drawing.Color.Black;
            _errorColor = System.Drawing.Color.Red;
            _goodDesignColor = System.Drawing.Color.Green;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion


        #region implementation
        /// <summary>
        /// Set the dialog components with teh current data
        /// </summary>
        public void SetDialog()
        {
            m_currentSection = CalcExt().GetExtensionData();

            m_correctDepth = CalcExt().GetExtensionData().Geometry.Height;

            // Sets the right factory according to the sect type.
            SetFactory();
            // Sets the headers in dgvAreaReinf according to the sect type.
            SetHeights();

            SetUnits();
            // Generates the dgvAreaReinf.
            SetAreas(_defaultNumOfAreasPerSide, m_currentSection.AreaList.Count() == 0 && !CalcExt().IsSuppressed());
        }

        /// <summary>
        /// Saves input data in Extension.Section object.
        /// </summary>
        public void SetData()
        {
            if (m_currentSection != null)
            {
                ReinforcedColumn.ColumnReinforcementData.ReinfAreaList areaList = m_currentSection.AreaList;

                // The stored list is always replaced, so any row removed from the grid is dropped
                // from the section.
                areaList.Areas = new List<ReinfArea>();

                // Take all input from the dgvAreaReinf to input list and save it in the section (except last row with default values)
                for (int row = 0; row < dgvAreaReinf.Rows.Count - 1; row++)
                {
                    DataGridViewRow tempRow = dgvAreaReinf.Rows[row];
                    // call virtual method
                    ReinfArea area = m_dataHandler.CreateReinfAreaFromRow(tempRow);

                    if (area != null)
                    {
                        areaList.Areas.Add(area);
                    }
                }
                // The areas are kept sorted by position. Entries that are not ReinfAreaColumn
                // compare as equal.
                areaList.Areas.Sort((a, b) => { return m_dataHandler.Compare(a, b); });
            }
        }

        public void EnableControls(bool enable)
        {
            if (enable)
            {
                foreach (System.Windows.Forms.Control c in Controls)
                {
                    c.Enabled = true;
                    if (c is System.Windows.Forms.DataGridView)
                    {
                        DataGridView dgv = c as DataGridView;
                        dgv.ReadOnly = false;
                    }
                }
                SetDialog();
            }
            else
            {
                // The grid is saved before its controls are locked, so values typed just before
                // disabling are not lost.
                SetData();
                System.Windows.Forms.Control.ControlCollection controls = this.Controls;

                foreach (System.Windows.Forms.Control c in controls)
                {

                    if (c is DataGridView)
                    {
                        DataGridView dgv = c as DataGridView;
                        dgv.ReadOnly = true;
                        foreach (DataGridViewColumn col in dgv.Columns)
                        {
                            col.DefaultCellStyle.BackColor = Control.DefaultBackColor;
                        }
                        // A grid stays enabled but read-only, so its contents can still be
                        // scrolled and selected.
                        continue;
                    }

                    c.Enabled = false;
                    if (!(c is GroupBox))
                    {
                        c.BackColor = System.Drawing.SystemColors.Window;
                    }
                }
            }
        }

        /// <summary>
        /// Set the dialog layout.
        /// </summary>
        public void SetLayout()
        {
            ControlHelpers.ControlUtilities.ApplyUserControlLabels(CalcExt(), this);
            SetAreas(GetLineNum(), false);
        }

        #region SetDialog() implementation

        /// <summary>
        /// Creates the dgvAreaReinf columns according to the section type
        /// </summary>
        void SetHeights()
        {
            m_columnInfoTable.Clear();
            m_dataHandler.AddColumnInfo(ref m_columnInfoTable, m_correctDepth);
            dgvAreaReinf.Columns.Clear();
            // Columns after the midpoint are made read-only; the rest stay editable. With 5
            // columns (dual handler) the midpoint is Ceiling(4*0.5)=2, so position and the two
            // required areas (0..2) are editable and the two provided areas (3, 4) are read-only.
            // With 3 columns (single handler) it is Ceiling(2*0.5)=1, so columns 0..1 are editable
            // and column 2 is read-only.
            int EnabledIndex = (int)Math.Ceiling((m_columnInfoTable.Count - 1)*0.5);
            if (CalcExt().IsSuppressed())
            {
                // When the extension is suppressed, -1 makes every column read-only, and the
                // generate and CSV controls are disabled; only the clear button stays usable to
                // leave that state.
                EnabledIndex = -1;
                foreach (Control control in groupBox1.Controls)
                {
                    control.Enabled = false;
                }

                foreach (Control control in groupBox2.Controls)
                {
                    control.Enabled = false;
                }

                bClear.Enabled = true;
            }

            for (int index = 0; index < m_columnInfoTable.Count; index++)
            {
                ColumnDefinition info = m_columnInfoTable[index];

                // Columns are inserted at the index given by the definition, while the read-only
                // check below uses the loop index, so the definitions must be listed in index
                // order starting at 0.
                dgvAreaReinf.Columns.Insert(info.Index, new DataGridViewREXEditBoxColumn(info.HeaderName, CalcExt(), info.Unit, true, info.MaxVal, true, info.MinVal, null, info.Power));
                if (EnabledIndex < index)
                {
                    dgvAreaReinf.Columns[index].ReadOnly = true;
                    dgvAreaReinf.Columns[index].DefaultCellStyle.BackColor = Control.DefaultBackColor;
                }
            }
        }

        /// <summary>
        /// set the relevant units to the controls
        /// </summary>
        void SetUnits()
        {
            // When nothing is stored yet and the extension is not suppressed, the default count of
            // 10 is proposed; otherwise the stored count is shown.
            int lineNum = (m_currentSection.AreaList.Count() == 0 && !CalcExt().IsSuppressed()) ? _defaultNumOfAreasPerSide : m_currentSection.AreaList.Count();

            CalcExt().DFM.AddUnitObject(ebPosNum, EnumUnits.Other_Number, 1);
            CalcExt().DFM.SetBaseMinValue(ebPosNum, true, 0.0);
            CalcExt().DFM.SetBaseMaxValue(ebPosNum, true, _maxNumofAreasPerSide);
            CalcExt().DFM.SetDataBase(ebPosNum, lineNum);

            CalcExt().DFM.AddUnitObject(ebPosition, EnumUnits.Dimensions_Length, 1);
            CalcExt().DFM.SetBaseMinValue(ebPosition, true, 0.0);
            CalcExt().DFM.SetBaseMaxValue(ebPosition, true, m_correctDepth);

            CalcExt().DFM.AddUnitObject(ebArea, EnumUnits.Geometry_Surface, 1);
            CalcExt().DFM.SetBaseMinValue(ebArea, true, 0.0);
            CalcExt().DFM.SetBaseMaxValue(ebArea, true, maxArea);

            ebArea.SetValue(0.0);
            ebPosition.SetValue(0.0);
        }

        /// <summary>
        /// Sets the factory member (m_dataHandler) according to the sect type.
        /// </summary>
        public void SetFactory()
        {
            // Only section types 2 and 7 get a handler. For any other type m_dataHandler stays
            // null or keeps its previous value, and SetHeights would then fail.
            if (m_currentSection.Geometry.SectType == 2)
            {
                m_dataHandler = new DualDimensionAreaHandler();
            }
            else if (m_currentSection.Geometry.SectType == 7)
            {
                m_dataHandler = new SingleDimensionAreaHandler();
            }
        }

        #endregion UserControlReinfAreas() implementation

        #region Implementation

        /// <summary>
        /// Casts the extension to a ColumnReinforcementExtension object
        /// </summary>
        /// <returns></returns>
        ColumnReinforcement.Calculation.ColumnReinforcementExtension CalcExt()
        {
            return (ColumnReinforcement.Calculation.ColumnReinforcementExtension)ThisExtension;
        }

        /// <summary>
        /// Gets the number of lines from ebPosNum
        /// </summary>
        /// <returns></returns>
        int GetLineNum()
        {
            return (int)CalcExt().DFM.GetDataBase(ebPosNum);
        }

        /// <summary>
        /// Set row header
        /// </summary>
        private void SetHeaderValues()
        {
            // The loop stops one short of the row count, so the trailing new row gets no number.
            for (int iRowIndex = 1; iRowIndex < dgvAreaReinf.Rows.Count; ++iRowIndex)
            {
                dgvAreaReinf.Rows[iRowIndex - 1].HeaderCell.Value = iRowIndex.ToString();
            }
        }

        /// <summary>
        /// Marks the actual reinforcement area smaller than the requires reinforcement area in red and vice versa in green
        /// </summary>
        private void MarkReinfAreaSmaller()
        {
            // The grid is laid out as position, then N required columns, then N provided columns,
            // so required column i pairs with provided column i+N. For 5 columns N=(5-1)/2=2,
            // giving pairs 1-3 and 2-4. For 3 columns N=1, giving the pair 1-2.
            int numOfCols = (dgvAreaReinf.ColumnCount - 1) / 2;

            foreach (DataGridViewRow row in dgvAreaReinf.Rows)
            {
                for (int i = 1; i <= numOfCols; ++i)
                {
                    // A provided cell is coloured only when both values exist. Equal values count
                    // as meeting the requirement (green); anything else goes back to black.
                    if (row.Cells[i].Value != null && row.Cells[i + numOfCols].Value != null)
                    {
                        // The casts assume the cells hold boxed doubles, which is what the
                        // handlers and FillDGV write.
                        double colReq = (double)row.Cells[i].Value;
                        double colFact = (double)row.Cells[i + numOfCols].Value;

                        if (colReq <= colFact)
                        {
                            row.Cells[i + numOfCols].Style.ForeColor = _goodDesignColor;
                        }
                        else
                        {
                            row.Cells[i + numOfCols].Style.ForeColor = _errorColor;
                        }
                    }
                    else
                    {
                        row.Cells[i + numOfCols].Style.ForeColor = _defaultColor;
                    }
                }
            }
        }

        /// <summary>
        /// Fills the datagridview rows from the list of ReinfArea objects.
        /// </summary>
        private void SetAreasDataFromList()
        {
            ReinforcedColumn.ColumnReinforcementData.ReinfAreaList areaList = m_currentSection.AreaList;
            if (m_reinfAreasCollect != null)
            {
                dgvAreaReinf.Rows.Clear();

                // Fill all row input data from med list
                for (int i = 0; i < m_reinfAreasCollect.Count; i++)
                {
                    int rowIndex = dgvAreaReinf.Rows.Add();
                    // Each row is only filled when a stored area matches the extension's area;
                    // otherwise the row stays blank but is still numbered.
                    ReinfArea detArea = areaList.FindArea((m_reinfAreasCollect)[i]);
                    if (detArea != null)
                    {
                        m_dataHandler.FillInputsFromArea(detArea, (m_reinfAreasCollect)[i], dgvAreaReinf.Rows[rowIndex]);
                    }
                }
                SetHeaderValues();
                MarkReinfAreaSmaller();
            }
        }

        /// <summary>
        /// Sets the position values in column 0, if the data in columns 1 or 2 were changed.
        /// </summary>
        /// <param name="iRowIndex">The index of the changed row.</param>
        private void SetPositionValues(int iRowIndex)
        {
            if (m_reinfAreasCollect != null)
            {
                for (int i = 0; i < m_reinfAreasCollect.Count; ++i)
                {
                    ReinfAreaColumn areaColData = m_reinfAreasCollect[i] as ReinfAreaColumn;
                    if (areaColData != null)
                    {
                        // A position is compared with tolerance, and only the matching entry
                        // refreshes the provided columns of the edited row.
                        double newPos = (double)dgvAreaReinf.Rows[iRowIndex].Cells[0].Value;
                        if (REXGeomUtilityBase.IsEqual(areaColData.Position, newPos))
                        {
                            m_dataHandler.UpdateInputsWithNewPosition(m_reinfAreasCollect[i], dgvAreaReinf.Rows[iRowIndex]);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies dgvAreaReinf data to clipboard.
        /// </summary>
        private void WriteToClipboard()
        {
            DataObject dataObject = dgvAreaReinf.GetClipboardContent();

            Clipboard.SetDataObject(dataObject);
        }

        public void PasteFromCsv(string data, string filePath)
        {
            ClipboardData clipData = new ClipboardData(data);
            // A CSV import always starts at row 0, column 0 and replaces the whole grid.
            bool isSucceeded = FillDGV(clipData, 0, 0, filePath);

            if (!isSucceeded)
            {
                MessageBox.Show(ThisExtension.GetForm(), Texts.ErrorCsvData(), Texts.RexModuleDescription());
            }
        }

        /// <summary>
        /// Fills the datagridview inputs from the data saved in the clipboard
        /// </summary>
        private void WriteFromClipboard()
        {
            // A selected new row is deselected and its edit is cancelled first, so the paste does
            // not start from an uncommitted placeholder row.
            if (dgvAreaReinf.SelectedRows.Contains(dgvAreaReinf.Rows[dgvAreaReinf.NewRowIndex]))
            {
                dgvAreaReinf.Rows[dgvAreaReinf.NewRowIndex].Selected = false;
                dgvAreaReinf.CancelEdit();
            }
            System.Windows.Forms.IDataObject dataObject = Clipboard.GetDataObject();

            if (ClipboardData.ClipboardContainsValidData())
            {
                FillFromDataObject(dataObject);
            }
        }

        private void FillFromDataObject(IDataObject dataObject)
        {
            // The paste starts at the top-left cell of the selection: the lowest row and column
            // over all the selected cells.
            int row = dgvAreaReinf.CurrentCell.RowIndex;
            int col = dgvAreaReinf.CurrentCell.ColumnIndex;
            foreach (DataGridViewCell cell in dgvAreaReinf.SelectedCells)
            {
                col = cell.ColumnIndex < col ? cell.ColumnIndex : col;
                row = cell.RowIndex < row ? cell.RowIndex : row;
            }

            ClipboardData clipData = new ClipboardData(dataObject);
            bool isSucceeded = FillDGV(clipData, row, col, string.Empty);

            if (!isSucceeded)
            {
                MessageBox.Show(ThisExtension.GetForm(), Texts.ErrorCopyPaste(), Texts.RexModuleDescription());
            }
        }
        /// <summary>
        /// Calculates the headers and number of lines according to the arguments.
        /// Calls functions to generate dgvAreaReinf data.
        /// </summary>
        /// <param name="a_iNumOfLines">Lines count from ebPosNum.</param>
        /// <param name="a_CPMngrCleared">Whether the areas have to be created anew.</param>
        private void SetAreas(int a_iNumOfLines, bool a_CPMngrCleared)
        {
            double newDist;

            if (a_CPMngrCleared == true)
            {
                // The column height is split evenly. For example, a height of 3.0 with 10 lines
                // gives a spacing of 0.3. Zero lines give a spacing of 0 instead of dividing by
                // zero.
                newDist = (a_iNumOfLines != 0) ? m_correctDepth / a_iNumOfLines : 0;
                // ReinfArea objects creation.
                CalcExt().GetExtensionData().AreaList.CreateUniformAreas(a_iNumOfLines, newDist);
            }
            // Get the ReinfArea objects from the rebar extension.
            RebarExport.ColumnRebarExtension rebarExtension = (RebarExport.ColumnRebarExtension)CalcExt().GetContextHandler();

            // The grid is always rebuilt from the rebar extension's list rather than from the
            // stored areas, so provided values and positions come back in the extension's current
            // units.
            rebarExtension.GetReinforcementAreas(out m_reinfAreasCollect);
            // Set the controls according to the ReinfArea data.
            SetAreasDataFromList();

            this.ebOpenCsv.Text = string.Empty;
        }

        /// <summary>
        /// Calls each helper function according to the arguments.
        /// </summary>
        /// <param name="a_clipboardData">The clipboard data.</param>
        /// <param name="a_iRow">The row index to start the filling in.</param>
        /// <param name="a_iCol">The col index to start the filling in.</param>
        /// <param name="data">The text shown in ebOpenCsv after the data were filled in</param>
        private bool FillDGV(ClipboardData a_clipboardData, int a_iRow, int a_iCol, string data)
        {
            bool ret = true;
            // Each line gets three slots preset to NaN; cells that are empty or skipped keep NaN.
            // Only the first three fields of a line can be stored, and writing a fourth one would
            // overrun the slot array.
            double[][] convertedClipboardData = new double[a_clipboardData.Lines.Length][];
            for (int lineIndex = 0; lineIndex < convertedClipboardData.Length; ++lineIndex)
            {
                convertedClipboardData[lineIndex] = new double[3];
                for (int columnIndex = 0; columnIndex < convertedClipboardData[lineIndex].Length; ++columnIndex)
                {
                    convertedClipboardData[lineIndex][columnIndex] = double.NaN;
                }
            }
            bool copyIsSucceeded = true;

            for (int iLineIndex = 0; iLineIndex < a_clipboardData.Lines.Length && copyIsSucceeded != false; ++iLineIndex)
            {
                // Parsing stops at the first empty line; the later lines keep NaN.
                if (a_clipboardData.Lines[iLineIndex].Length <= 0)
                {
                    break;
                }
                string[] parts = a_clipboardData.Lines[iLineIndex].Split(a_clipboardData.ValDelimiters, StringSplitOptions.None);
                for (int iField = 0; iField < parts.Length && copyIsSucceeded != false; ++iField)
                {
                    // Fields past the last column or landing on a read-only cell end the line, so
                    // provided areas are never pasted.
                    if ((a_iCol + iField) >= dgvAreaReinf.ColumnCount || dgvAreaReinf.Rows[a_iRow].Cells[a_iCol + iField].ReadOnly == true)
                    {
                        break;
                    }

                    copyIsSucceeded = CheckIfDataIsValid(a_iCol + iField, parts[iField], a_clipboardData.DecDelimiter, out convertedClipboardData[iLineIndex][iField]);
                }
            }

            ret = copyIsSucceeded;

            // Nothing is changed unless every field parsed and the user confirms removing the
            // existing rows.
            if (ret == true && DialogResult.OK == MessageBox.Show(ThisExtension.GetForm(), Texts.MsgGridDataRemove(), Texts.RexModuleDescription(), MessageBoxButtons.OKCancel))
            {
                // Removes all rows except the last one which contains proposed values.
                for (int index = dgvAreaReinf.Rows.Count - 1; index > a_iRow; --index)
                {
                    dgvAreaReinf.Rows.RemoveAt(a_iRow);
                }

                // Copies all the clipboard data to the dgvAreaReinf.
                for (int iRow = 0; iRow < convertedClipboardData.Length; ++iRow)
                {
                    dgvAreaReinf.Rows.Add();

                    for (int iCol = 0; iCol < convertedClipboardData[iRow].Length && (a_iCol + iCol) < dgvAreaReinf.ColumnCount; ++iCol)
                    {
                        try
                        {
                            // The new rows are filled at a_iRow+iRow. A value the cell rejects
                            // cancels the edit and fails the whole paste, but the rows already
                            // written stay.
                            dgvAreaReinf.Rows[a_iRow + iRow].Cells[a_iCol + iCol].Value = convertedClipboardData[iRow][iCol];
                        }
                        catch (System.FormatException)
                        {
                            dgvAreaReinf.CancelEdit();
                            ret = false;
                        }
                    }
                }

                if (ret == true)
                {
                    // Saves dgvAreaReinf data to section
                    SetData();
                    // Get the ReinfArea objects from the rebar extension in the new dimension units.
                    RebarExport.ColumnRebarExtension rebarExtension = (RebarExport.ColumnRebarExtension)CalcExt().GetContextHandler();
                    rebarExtension.GetReinforcementAreas(out m_reinfAreasCollect);

                    SetAreasDataFromList();
                    this.ebOpenCsv.Text = data;
                }
            }
            return ret;

        }

        /// <summary>
        /// Checks whether the cell value is a valid number or length and converts it.
        /// </summary>
        /// <param name="a_iColNum">Column number in the dgvAreaReinf.</param>
        /// <param name="a_sCellValue">The value in one cell.</param>
        /// <param name="a_sDelimiter">The delimiter used in the data.</param>
        /// <param name="a_dReturnValue">The value to be returned to fill in dgvAreaReinf data.</param>
        /// <returns>If the value is OK, returns true. Else, false.</returns>

        private bool CheckIfDataIsValid(int a_iColNum, string a_sCellValue, string a_sDelimiter, out double a_dReturnValue)
        {
            a_dReturnValue = double.NaN;
            bool ret = true;

            // An empty field counts as valid and leaves NaN.
            if (string.IsNullOrEmpty(a_sCellValue) == false)
            {
                bool signsOK = true;
                // Column 0 is parsed as a length through ebPosition; any other column is parsed as
                // an area through ebArea, so the edit box's unit conversion and range check apply.
                Autodesk.REX.Controls.REXEditBox dataInput = (a_iColNum == 0) ? ebPosition : ebArea;
                // The decimal delimiter is placed into the pattern unescaped, so a delimiter that
                // has a meaning in regular expressions would change what matches. Signs and
                // exponents are never accepted.
                Regex intRegex = new Regex(@"^\d+(" + a_sDelimiter + @"\d+)?$");
                // Feet-inch text with an optional fraction is also allowed. The pattern matches an
                // empty string too, but empty fields are already handled above.
                Regex feetFracInchRegex = new Regex(@"^(\d+'?)? *-? *(\d+""?)? *((\d+) */ *(\d+)""?)?$");

                if (intRegex.IsMatch(a_sCellValue) || feetFracInchRegex.IsMatch(a_sCellValue))
                {
                    CalcExt().DFM.SetDataText(dataInput, a_sCellValue);
                    // The value is only accepted when the edit box stays in its standard state,
                    // which rejects text that is out of range or cannot be converted.
                    if (dataInput.ControlState == Autodesk.REX.Controls.Common.EControlState.STANDARD)
                    {
                        a_dReturnValue = CalcExt().DFM.GetDataBase(dataInput);
                    }
                    else
                    {
                        signsOK = false;
                    }
                }
                else
                {
                    signsOK = false;
                }

                if (signsOK == false)
                {
                    ret = false;
                }
            }
            return ret;
        }
        #endregion Implementation

        #region Events

        /// <summary>
        /// Updates the dgvAreaReinf according to the new data entered by the user.
        /// </summary>
        /// <param name="sender">The object that the event has accoured in.</param>
        /// <param name="e">Information about the event.</param>
        private void OnGenerateButtonClick(object sender, EventArgs e)
        {
            SetAreas(GetLineNum(), true);
        }
        private void OnOpenCsv(object sender, EventArgs e)
        {
            CalcExt().ImportCsvFile();
        }

        /// <summary>
        ///  Clears the dgvAreaREinf. 
        /// </summary>
        private void OnClearButtonClick(object sender, EventArgs e)
        {
            // This is the same midpoint as in SetHeights. Clearing makes the columns up to it
            // editable again, undoing the suppressed state.
            int startIndex = (int)Math.Ceiling((m_columnInfoTable.Count - 1) * 0.5);
            for (int index = 0; index < m_columnInfoTable.Count && startIndex >= index; ++index)
            {
                dgvAreaReinf.Columns[index].ReadOnly = false;
                dgvAreaReinf.Columns[index].DefaultCellStyle.BackColor = System.Drawing.SystemColors.Window;
            }
            foreach (Control control in groupBox1.Controls)
            {
                control.Enabled = true;
            }

            foreach (Control control in groupBox2.Controls)
            {
                // The edit boxes in groupBox2 stay disabled; only the buttons are turned back on.
                if (!(control is Autodesk.REX.Controls.REXEditBox))
                {
                    control.Enabled = true;
                }
            }

            bClear.Enabled = false;
            CalcExt().ActivateAreasMode();
        }
        /// <summary>
        /// Update quantity of the dgvAreaReinf column according to the rows count.
        /// </summary>
        private void OnDataGridRowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            SetHeaderValues();
        }

        /// <summary>
        /// Update quantity of the dgvAreaReinf column according to the rows count.
        /// </summary>
        private void OnDataGridRowsRemoved(object sender, DataGridViewRowsRemovedEventArgs e)
        {
            SetHeaderValues();
        }

        /// <summary>
        /// Uploads the corrent values to the dgv in case the user changed a value in the sections 
        /// position column.
        /// </summary>
        private void OnCellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // A position edit saves the grid and reloads from the extension, so the provided
            // values for the new position can be looked up. Other edits only recolour the cells.
            if ((e.ColumnIndex == 0) && dgvAreaReinf.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
            {
                // Saves dgvAreaReinf data to section.
                SetData();
                // Get the ReinfArea objects from the rebar extension in the new dimension units.
                RebarExport.ColumnRebarExtension rebarExtension = (RebarExport.ColumnRebarExtension)CalcExt().GetContextHandler();
                rebarExtension.GetReinforcementAreas(out m_reinfAreasCollect);

                SetPositionValues(e.RowIndex);
            }
            MarkReinfAreaSmaller();
        }

        /// <summary>
        /// add the copy and paste functionality to the grid
        /// </summary>
        private void OnKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.C && e.Control == true)
            {
                WriteToClipboard();
                // Ctrl+C is marked as handled so the grid's own copy does not run as well. Ctrl+V
                // is not marked.
                e.Handled = true;
            }
            if (e.KeyCode == Keys.V && e.Control == true)
            {
                WriteFromClipboard();
                MarkReinfAreaSmaller();
            }
        }
        #endregion Events
        #endregion
        #region Components

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button bGenerate;
        private System.Windows.Forms.Label label1;
        private Autodesk.REX.Controls.REXEditBox ebPosNum;
        private System.Windows.Forms.DataGridView dgvAreaReinf;
        private Autodesk.REX.Controls.REXEditBox ebPosition;
        private Autodesk.REX.Controls.REXEditBox ebArea;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Button bClear;
        private System.Windows.Forms.Button bOpenCsv;
        private System.Windows.Forms.Label lOpenCsv;
        private Autodesk.REX.Controls.REXEditBox ebOpenCsv;

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlReinfAreas));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.ebPosNum = new Autodesk.REX.Controls.REXEditBox();
            this.bGenerate = new System.Windows.Forms.Button();
            this.dgvAreaReinf = new System.Windows.Forms.DataGridView();
            this.ebPosition = new Autodesk.REX.Controls.REXEditBox();
            this.ebArea = new Autodesk.REX.Controls.REXEditBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.bClear = new System.Windows.Forms.Button();
            this.bOpenCsv = new System.Windows.Forms.Button();
            this.ebOpenCsv = new Autodesk.REX.Controls.REXEditBox();
            this.lOpenCsv = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAreaReinf)).BeginInit();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.ebPosNum);
            this.groupBox1.Controls.Add(this.bGenerate);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // ebPosNum
            // 
            this.ebPosNum.BackColor = System.Drawing.SystemColors.Window;
            this.ebPosNum.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.ebPosNum.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.ebPosNum.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.ebPosNum.Complex = false;
            this.ebPosNum.ComplexSpaceSeparator = false;
            this.ebPosNum.ComplexUnitOnEnd = false;
            this.ebPosNum.CorrectValue = "";
            this.ebPosNum.DataType = Autodesk.REX.Controls.Common.EControlType.Text;
            this.ebPosNum.Epsilon = 0D;
            this.ebPosNum.InvalidCharacters = "";
            resources.ApplyResources(this.ebPosNum, "ebPosNum");
            this.ebPosNum.MaxTokens = 0;
            this.ebPosNum.MinTokens = 0;
            this.ebPosNum.Name = "ebPosNum";
            this.ebPosNum.OnDisableAction = default(Autodesk.REX.Controls.Common.EOnDisable);
            this.ebPosNum.OriginalTextOnEnter = false;
            this.ebPosNum.RangeMax = 0D;
            this.ebPosNum.RangeMin = 0D;
            this.ebPosNum.RememberCorrect = false;
            this.ebPosNum.RoundingFractional = default(Autodesk.REX.Controls.Common.EFractialRound);
            this.ebPosNum.RoundingIncrement = 1E-08D;
            this.ebPosNum.Separator = ".";
            // 
            // bGenerate
            // 
            resources.ApplyResources(this.bGenerate, "bGenerate");
            this.bGenerate.Name = "bGenerate";
            this.bGenerate.UseVisualStyleBackColor = true;
            this.bGenerate.Click += new System.EventHandler(this.OnGenerateButtonClick);
            // 
            // dgvAreaReinf
            // 
            this.dgvAreaReinf.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            resources.ApplyResources(this.dgvAreaReinf, "dgvAreaReinf");
            this.dgvAreaReinf.Name = "dgvAreaReinf";
            this.dgvAreaReinf.RowsAdded += new System.Windows.Forms.DataGridViewRowsAddedEventHandler(this.OnDataGridRowsAdded);
            this.dgvAreaReinf.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnCellEndEdit);
            this.dgvAreaReinf.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnKeyDown);
            this.dgvAreaReinf.RowsRemoved += new System.Windows.Forms.DataGridViewRowsRemovedEventHandler(this.OnDataGridRowsRemoved);
            // 
            // ebPosition
            // 
            this.ebPosition.BackColor = System.Drawing.Color.LightCoral;
            this.ebPosition.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.ebPosition.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.ebPosition.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.ebPosition.Complex = false;
            this.ebPosition.ComplexSpaceSeparator = false;
            this.ebPosition.ComplexUnitOnEnd = false;
            this.ebPosition.CorrectValue = null;
            this.ebPosition.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.ebPosition.Epsilon = 0D;
            this.ebPosition.InvalidCharacters = "";
            resources.ApplyResources(this.ebPosition, "ebPosition");
            this.ebPosition.MaxTokens = 0;
            this.ebPosition.MinTokens = 0;
            this.ebPosition.Name = "ebPosition";
            this.ebPosition.OnDisableAction = default(Autodesk.REX.Controls.Common.EOnDisable);
            this.ebPosition.OriginalTextOnEnter = false;
            this.ebPosition.RangeMax = 0D;
            this.ebPosition.RangeMin = 0D;
            this.ebPosition.RememberCorrect = false;
            this.ebPosition.RoundingFractional = default(Autodesk.REX.Controls.Common.EFractialRound);
            this.ebPosition.RoundingIncrement = 0.0001D;
            this.ebPosition.Separator = ",";
            this.ebPosition.Tag = "UC_StructureDim";
            // 
            // ebArea
            // 
            this.ebArea.BackColor = System.Drawing.Color.LightCoral;
            this.ebArea.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.ebArea.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.ebArea.ColorBackgroundStandard = System.Drawing.Color.LightGray;
            this.ebArea.Complex = false;
            this.ebArea.ComplexSpaceSeparator = false;
            this.ebArea.ComplexUnitOnEnd = false;
            this.ebArea.CorrectValue = null;
            this.ebArea.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.ebArea.Epsilon = 0D;
            this.ebArea.InvalidCharacters = "";
            resources.ApplyResources(this.ebArea, "ebArea");
            this.ebArea.MaxTokens = 0;
            this.ebArea.MinTokens = 0;
            this.ebArea.Name = "ebArea";
            this.ebArea.OnDisableAction = default(Autodesk.REX.Controls.Common.EOnDisable);
            this.ebArea.OriginalTextOnEnter = false;
            this.ebArea.RangeMax = 0D;
            this.ebArea.RangeMin = 0D;
            this.ebArea.RememberCorrect = false;
            this.ebArea.RoundingFractional = default(Autodesk.REX.Controls.Common.EFractialRound);
            this.ebArea.RoundingIncrement = 0.001D;
            this.ebArea.Separator = ".";
            this.ebArea.Tag = "UC_StructureDim";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.lOpenCsv);
            this.groupBox2.Controls.Add(this.ebOpenCsv);
            this.groupBox2.Controls.Add(this.bOpenCsv);
            this.groupBox2.Controls.Add(this.bClear);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // bClear
            // 
            resources.ApplyResources(this.bClear, "bClear");
            this.bClear.Name = "bClear";
            this.bClear.UseVisualStyleBackColor = true;
            this.bClear.Click += new System.EventHandler(this.OnClearButtonClick);
            // 
            // bOpenCsv
            // 
            resources.ApplyResources(this.bOpenCsv, "bOpenCsv");
            this.bOpenCsv.Name = "bOpenCsv";
            this.bOpenCsv.UseVisualStyleBackColor = true;
            this.bOpenCsv.Click += new System.EventHandler(this.OnOpenCsv);
            // 
            // ebOpenCsv
            // 
            this.ebOpenCsv.BackColor = System.Drawing.SystemColors.Window;
            this.ebOpenCsv.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.ebOpenCsv.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.ebOpenCsv.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.ebOpenCsv.Complex = false;
            this.ebOpenCsv.ComplexSpaceSeparator = false;
            this.ebOpenCsv.ComplexUnitOnEnd = false;
            this.ebOpenCsv.CorrectValue = "";
            this.ebOpenCsv.DataType = Autodesk.REX.Controls.Common.EControlType.Text;
            resources.ApplyResources(this.ebOpenCsv, "ebOpenCsv");
            this.ebOpenCsv.Epsilon = 0D;
            this.ebOpenCsv.InvalidCharacters = "";
            this.ebOpenCsv.MaxTokens = 0;
            this.ebOpenCsv.MinTokens = 0;
            this.ebOpenCsv.Name = "ebOpenCsv";
            this.ebOpenCsv.OnDisableAction = default(Autodesk.REX.Controls.Common.EOnDisable);
            this.ebOpenCsv.OriginalTextOnEnter = false;
            this.ebOpenCsv.RangeMax = 0D;
            this.ebOpenCsv.RangeMin = 0D;
            this.ebOpenCsv.RememberCorrect = false;
            this.ebOpenCsv.RoundingFractional = default(Autodesk.REX.Controls.Common.EFractialRound);
            this.ebOpenCsv.RoundingIncrement = 1E-08D;
            this.ebOpenCsv.Separator = ".";
            // 
            // lOpenCsv
            // 
            resources.ApplyResources(this.lOpenCsv, "lOpenCsv");
            this.lOpenCsv.Name = "lOpenCsv";
            // 
            // UserControlReinfAreas
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.ebPosition);
            this.Controls.Add(this.ebArea);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.dgvAreaReinf);
            this.Name = "UserControlReinfAreas";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAreaReinf)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        #region Factory implementation

        /// <summary> 
        /// Holds the data pasted from the clipboard or read from a csv file.
        /// </summary>
        internal class ClipboardData
        {
            #region Members

            string[] m_data;
            string m_decDelimiter;
            string[] m_valDelimiters;
            string m_dataFormat;
            #endregion
            #region Construction/destruction

            /// <summary>
            /// Gets the data from the oiginal dataobject.
            /// </summary>
            /// <param name="dataObject">The data object retreived from the clipboard.</param>
            internal ClipboardData(IDataObject dataObject)
            {
                // When there is no usable clipboard format, the fields stay null and Lines is
                // null, so FillDGV would fail on Lines.Length.
                if (!ClipboardContainsValidData())
                {
                    return;
                }

                // The formats are tried in this order: CSV first, then Unicode text, then plain
                // text.
                if (Clipboard.ContainsData(DataFormats.CommaSeparatedValue))
                {
                    m_dataFormat = DataFormats.CommaSeparatedValue;
                }
                else if (Clipboard.ContainsData(DataFormats.UnicodeText))
                {
                    m_dataFormat = DataFormats.UnicodeText;
                }
                else if (Clipboard.ContainsData(DataFormats.Text))
                {
                    m_dataFormat = DataFormats.Text;
                }

                object objData = dataObject.GetData(m_dataFormat);

                string data = objData as string;
                if (data == null)
                {
                    // CSV data may come as a MemoryStream instead of a string, so it is read as
                    // text.
                    MemoryStream ms = objData as MemoryStream;
                    if (ms != null)
                    {
                        data = new StreamReader(ms).ReadToEnd();
                    }
                }
                if (data == null)
                {
                    return;
                }

                char[] rowDelimiter = { '\r', '\n', '\0' };
                // Any mix of CR, LF or NUL ends a line, and blank lines are removed, so Lines
                // never holds an empty entry.
                m_data = data.Split(rowDelimiter, StringSplitOptions.RemoveEmptyEntries);

                string[] delimeters = { string.Empty };
                string[] decimalDelimeters = { string.Empty };

                // The culture's list separator and decimal separator are the defaults. For CSV
                // taken from the clipboard they are kept as they are.
                delimeters[0] = Localization.CultureHelper.GetSystemUiCulture().TextInfo.ListSeparator;
                decimalDelimeters[0] = Localization.CultureHelper.GetSystemUiCulture().NumberFormat.CurrencyDecimalSeparator;

                if (!m_dataFormat.Equals(DataFormats.CommaSeparatedValue))
                {
                    // An empty text leaves m_data with no entries, and m_data[0] would then throw.
                    DetectCurrentDelimiter(m_data[0], ref delimeters[0], ref decimalDelimeters[0]);
                }

                m_decDelimiter = decimalDelimeters[0];

                m_valDelimiters = delimeters;
            }

            /// <summary>
            /// Gets the data from csv file.
            /// </summary>
            /// <param name="data">The content of the csv file</param>
            internal ClipboardData(string data)
            {
                if (data == null)
                {
                    return;
                }

                char[] rowDelimiter = { '\r', '\n', '\0' };
                m_data = data.Split(rowDelimiter, StringSplitOptions.RemoveEmptyEntries);

                string[] delimeters = { string.Empty };
                string[] decimalDelimeters = { string.Empty };

                delimeters[0] = Localization.CultureHelper.GetSystemUiCulture().TextInfo.ListSeparator;
                decimalDelimeters[0] = Localization.CultureHelper.GetSystemUiCulture().NumberFormat.CurrencyDecimalSeparator;

                // Data from a file is always checked for its delimiter. An empty file leaves
                // m_data with no entries, so m_data[0] would throw.
                DetectCurrentDelimiter(m_data[0], ref delimeters[0], ref decimalDelimeters[0]);

                m_decDelimiter = decimalDelimeters[0];

                m_valDelimiters = delimeters;
            }


            #endregion

            #region Properties

            /// <summary>
            /// The data was in the clipboard.
            /// </summary>
            public string[] Lines
            {
                get { return m_data; }
            }

            /// <summary>
            /// The decimal delimiter.
            /// </summary>
            public string DecDelimiter
            {
                get { return m_decDelimiter; }
            }

            /// <summary>
            /// The values delimiters.
            /// </summary>
            public string[] ValDelimiters
            {
                get { return m_valDelimiters; }
            }
            #endregion
            #region Static methods

            /// <summary>
            /// Checks whether the clipboard contains valid data.
            /// </summary>
            /// <returns>true if Clipboard contains any valid data, false otherwise.</returns>
            internal static bool ClipboardContainsValidData()
            {
                bool ret = false;
                if (Clipboard.ContainsData(DataFormats.CommaSeparatedValue) ||
                    Clipboard.ContainsData(DataFormats.UnicodeText) ||
                    Clipboard.ContainsData(DataFormats.Text))
                {
                    ret = true;
                }

                return ret;
            }
            #endregion

            #region Implementation

            /// <summary>
            /// Detects the delimiter used in the line; if none of the known delimiters
            /// is found, the passed delimiter stays.
            /// </summary>
            /// <param name="a_line">String to find the delimiter in.</param>
            /// <param name="io_delimiter">The delimiter to go over.</param>
            private void DetectCurrentDelimiter(string a_line, ref string io_delimiter, ref string a_decDelimiter)
            {
                char decDelimiter;
                // Checks whether what been past to the function is ok (not empty or null).
                if (!string.IsNullOrEmpty(a_line) && char.TryParse(a_decDelimiter, out decDelimiter))
                {
                    string inputWithoutDelimeter = string.Empty;

                    int offset = 0;
                    foreach (char curChar in a_line)
                    {
                        // Letters, digits and the decimal separator are removed; what is left are
                        // the candidate delimiters.
                        if (char.IsLetterOrDigit(curChar) || curChar.Equals(decDelimiter))
                        {
                            continue;
                        }

                        inputWithoutDelimeter = inputWithoutDelimeter.Insert(offset++, curChar.ToString());

                    }

                    char com = ',';
                    char sem = ';';
                    char tab = '\t';
                    char sps = ' ';

                    // Semicolon wins over comma, comma over tab, and tab over space. For example,
                    // "1,5;2,0" with a comma decimal separator gives ';'.
                    if (inputWithoutDelimeter.Contains(sem.ToString()))
                    {
                        io_delimiter = sem.ToString();
                    }
                    else if (inputWithoutDelimeter.Contains(com.ToString()))
                    {
                        io_delimiter = com.ToString();
                    }
                    else if (inputWithoutDelimeter.Contains(tab.ToString()))
                    {
                        io_delimiter = tab.ToString();
                    }
                    else if (inputWithoutDelimeter.Contains(sps.ToString()))
                    {
                        io_delimiter = sps.ToString();
                    }
                }
            }
            #endregion
        }
        #region DataGridHandling abstract classes
        /// <summary> 
        /// Handles the data flow between the section inputs and the dgvAreaReinf.
        /// </summary>
        internal abstract class dataManager
        {
            /// <summary>
            /// Fill dgvAreaReinf row with ReinfArea data.
            /// </summary>
            /// <param name="a_detailAreaData">ReinfArea data</param>
            /// <param name="a_reinfAreaData">ReinfAres data</param>
            /// <param name="io_dgvRow">The dgv row to fill in</param>
            internal abstract void FillInputsFromArea(ReinfArea a_detailAreaData, ReinfArea a_reinfAreaData, DataGridViewRow io_dgvRow);

            /// <summary>
            /// Creates a ReinfArea object from the inputs of a row.
            /// </summary>
            /// <param name="a_dgvRow">Row in dgvAreaReinf.</param>
            /// <returns>The new ReinfArea object, or null if the row has no position.</returns>
            internal abstract ReinfArea CreateReinfAreaFromRow(DataGridViewRow a_dgvRow);

            /// <summary>
            /// Changes the position in dgvAreaReinf.
            /// </summary>
            /// <param name="a_reinfObject">The ReinfArea object to copy the data from.</param>
            /// <param name="io_dgvRow">The dgvRow to copy the data to.</param>
            internal abstract void UpdateInputsWithNewPosition(ReinfArea a_reinfObject, DataGridViewRow io_dgvRow);

            /// <summary>
            /// Adds ColumnDefinition elements to a column collection. The information are regular to the dgvAreaReinf header according to column index.
            /// </summary>
            /// <param name="io_colInfoTable">The column collection to add the information to.</param>
            internal abstract void AddColumnInfo(ref List<ColumnDefinition> io_colInfoTable, double a_maxVal);

            /// <summary>
            /// Compares between two ReinfArea objects according to their position.
            /// </summary>
            /// <param name="a_reinfAreaObj1"></param>
            /// <param name="a_reinfAreaObj2"></param>
            /// <returns>0 - if the positions are equal, 1 - if the first parameter is greater than the second</returns>
            internal int Compare(ReinfArea a_reinfAreaObj1, ReinfArea a_reinfAreaObj2)
            {
                int retCompare = 0;
                ReinfAreaColumn reinfArea1 = a_reinfAreaObj1 as ReinfAreaColumn;
                ReinfAreaColumn reinfArea2 = a_reinfAreaObj2 as ReinfAreaColumn;

                // When either item is not a ReinfAreaColumn, the result is 0, so such items keep
                // no defined order.
                if (reinfArea1 != null && reinfArea2 != null)
                {
                    retCompare = reinfArea1.Position.CompareTo(reinfArea2.Position);
                }
                return retCompare;
            }
        }
        #endregion
        #region Handling classes
        /// <summary> 
        /// Handles the data flow for sections with reinforcement areas along B and H.
        /// </summary>
        internal class DualDimensionAreaHandler : dataManager
        {
            /// <summary>
            /// Convert a dgvAreaReinf row to ReinfArea object.
            /// </summary>
            /// <param name="a_dgvRow">The row to convert.</param>
            /// <returns>The new ReinfArea object, or null if the row has no position.</returns>
            internal override ReinfArea CreateReinfAreaFromRow(DataGridViewRow a_dgvRow)
            {
                ReinfArea retData = null;
                if (a_dgvRow != null && a_dgvRow.Cells[0].Value != null)
                {
                    double position = (double)a_dgvRow.Cells[0].Value;
                    // Areas that are not entered stay NaN and are not stored as zero.
                    ReinfAreaColumn newData = new ReinfAreaColumn(position, Double.NaN, Double.NaN);

                    if (a_dgvRow.Cells[1].Value != null)
                    {
                        newData.ReinfAlongB = (double)a_dgvRow.Cells[1].Value;
                    }
                    if (a_dgvRow.Cells[2].Value != null)
                    {
                        newData.ReinfAlongH = (double)a_dgvRow.Cells[2].Value;
                    }
                    retData = newData;
                }
                return retData;
            }

            /// <summary>
            /// Fills the cells in the dgvRow with a_detailAreaData and a_reinfAreaData
            /// </summary>
            /// <param name="a_detailAreaData">The ReinfArea object to be copied from</param>
            /// <param name="a_reinfAreaData">Additional data</param>
            /// <param name="io_dgvRow">The dgv to insert the data</param>
            internal override void FillInputsFromArea(ReinfArea a_detailAreaData, ReinfArea a_reinfAreaData, DataGridViewRow io_dgvRow)
            {
                ReinfAreaColumn detailedAreaData = a_detailAreaData as ReinfAreaColumn;
                ReinfAreaColumn minRequiredAreaData = a_reinfAreaData as ReinfAreaColumn;

                if (io_dgvRow != null && minRequiredAreaData != null)
                {
                    // The position and the provided values come from the extension's area. Only
                    // the required values come from the stored area, and those are left blank when
                    // no match is found.
                    io_dgvRow.Cells[0].Value = minRequiredAreaData.Position;
                    if (detailedAreaData != null)
                    {
                        io_dgvRow.Cells[1].Value = detailedAreaData.ReinfAlongB;
                    }
                    if (detailedAreaData != null)
                    {
                        io_dgvRow.Cells[2].Value = detailedAreaData.ReinfAlongH;
                    }
                    io_dgvRow.Cells[3].Value = minRequiredAreaData.ReinfAlongB;
                    io_dgvRow.Cells[4].Value = minRequiredAreaData.ReinfAlongH;
                }
            }

            /// <summary>
            /// Adds the dgvAreaReinf column header
            /// </summary>
            /// <param name="io_colInfoTable">List of column headers</param>
            /// <param name="a_maxVal"></param>
            internal override void AddColumnInfo(ref List<ColumnDefinition> io_colInfoTable, double a_maxVal)
            {
                // The five columns go position, required along B and H, then provided along B and
                // H. MarkReinfAreaSmaller and SetHeights depend on this order and count.
                io_colInfoTable.Add(new ColumnDefinition(0, Texts.AreaPosition(), EnumUnits.Dimensions_Length, 1, 0, a_maxVal));
                io_colInfoTable.Add(new ColumnDefinition(1, Texts.AreaTheorAlongB(), EnumUnits.Geometry_Surface, 1, 0, maxArea));
                io_colInfoTable.Add(new ColumnDefinition(2, Texts.AreaTheorAlongH(), EnumUnits.Geometry_Surface, 1, 0, maxArea));
                io_colInfoTable.Add(new ColumnDefinition(3, Texts.AreaParamAlongB(), EnumUnits.Geometry_Surface, 1, 0, maxArea));
                io_colInfoTable.Add(new ColumnDefinition(4, Texts.AreaParamAlongH(), EnumUnits.Geometry_Surface, 1, 0, maxArea));
            }

            /// <summary>
            /// Changes the position in dgvAreaReinf
            /// </summary>
            /// <param name="a_reinfObject">The ReinfArea object to copy the data from.</param>
            /// <param name="io_dgvRow">The dgvRow to copy the data to.</param>
            internal override void UpdateInputsWithNewPosition(ReinfArea a_reinfObject, DataGridViewRow io_dgvRow)
            {
                ReinfAreaColumn convertedData = a_reinfObject as ReinfAreaColumn;

                if (io_dgvRow != null && convertedData != null)
                {
                    io_dgvRow.Cells[3].Value = convertedData.ReinfAlongB;
                    io_dgvRow.Cells[4].Value = convertedData.ReinfAlongH;
                }
            }
        }
        /// <summary>
        /// Handles the data flow for sections with a single global reinforcement area.
        /// </summary>
        internal class SingleDimensionAreaHandler : dataManager
        {
            /// <summary>
            /// Convert a dgvAreaReinf row to ReinfArea object.
            /// </summary>
            /// <param name="a_dgvRow">The row to convert.</param>
            /// <returns>The new ReinfArea object, or null if the row has no position.</returns>
            internal override ReinfArea CreateReinfAreaFromRow(DataGridViewRow a_dgvRow)
            {
                ReinfArea retData = null;
                if (a_dgvRow != null && a_dgvRow.Cells[0].Value != null)
                {
                    double position = (double)a_dgvRow.Cells[0].Value;
                    ReinfAreaColumn newData = new ReinfAreaColumn(position, Double.NaN, Double.NaN);

                    if (a_dgvRow.Cells[1].Value != null)
                    {
                        newData.ReinfAlongB = (double)a_dgvRow.Cells[1].Value;
                    }
                    retData = newData;
                }
                return retData;
            }

            /// <summary>
            /// Fills the cells in the dgvRow with a_detailAreaData and a_reinfAreaData
            /// </summary>
            /// <param name="a_detailAreaData">The ReinfArea object to be copied from</param>
            /// <param name="a_reinfAreaData">Additional data</param>
            /// <param name="io_dgvRow">The dgv to insert the data</param>
            internal override void FillInputsFromArea(ReinfArea a_detailAreaData, ReinfArea a_reinfAreaData, DataGridViewRow io_dgvRow)
            {
                ReinfAreaColumn detailedAreaData = a_detailAreaData as ReinfAreaColumn;
                ReinfAreaColumn minRequiredAreaData = a_reinfAreaData as ReinfAreaColumn;

                if (io_dgvRow != null && minRequiredAreaData != null)
                {
                    io_dgvRow.Cells[0].Value = minRequiredAreaData.Position;
                    if (detailedAreaData != null)
                    {
                        io_dgvRow.Cells[1].Value = detailedAreaData.ReinfAlongB;
                    }
                    io_dgvRow.Cells[2].Value = minRequiredAreaData.ReinfAlongB;
                }
            }

            /// <summary>
            /// Adds the dgvAreaReinf column header
            /// </summary>
            /// <param name="io_colInfoTable">List of column headers</param>
            /// <param name="a_maxVal"></param>
            internal override void AddColumnInfo(ref List<ColumnDefinition> io_colInfoTable, double a_maxVal)
            {
                // The three columns go position, required, then provided. The layout must keep an
                // odd count so MarkReinfAreaSmaller and the read-only split line up.
                io_colInfoTable.Add(new ColumnDefinition(0, Texts.AreaPosition(), EnumUnits.Dimensions_Length, 1, 0, a_maxVal));
                io_colInfoTable.Add(new ColumnDefinition(1, Texts.AreaTheorGlobal(), EnumUnits.Geometry_Surface, 1, 0, maxArea));
                io_colInfoTable.Add(new ColumnDefinition(2, Texts.AreaParamGlobal(), EnumUnits.Geometry_Surface, 1, 0, maxArea));
            }

            /// <summary>
            /// Changes the position in dgvAreaReinf
            /// </summary>
            /// <param name="a_reinfObject">The ReinfArea object to copy the data from.</param>
            /// <param name="io_dgvRow">The dgvRow to copy the data to.</param>
            internal override void UpdateInputsWithNewPosition(ReinfArea a_reinfObject, DataGridViewRow io_dgvRow)
            {
                ReinfAreaColumn convertedData = a_reinfObject as ReinfAreaColumn;

                if (io_dgvRow != null && convertedData != null)
                {
                    io_dgvRow.Cells[2].Value = convertedData.ReinfAlongB;
                }
            }
        }


        /// <summary>
        /// An inner class for column information.
        /// </summary>
        internal class ColumnDefinition
        {
            #region Members
            private int m_index;
            private string m_headerName;
            private EnumUnits m_unit;
            private int m_power;
            private double m_minVal;
            private double m_maxVal;

            #endregion
            #region Construction / Destruction
            /// <summary>
            /// Default
            /// </summary>
            internal ColumnDefinition()
            {
                Index = 0;
                HeaderName = string.Empty;
                Unit = EnumUnits.Cost_CostCurr;
                Power = 1;
                MinVal = 0.0;
                MaxVal = 0.0;
            }

            /// <summary>
            /// Constructor
            /// </summary>
            internal ColumnDefinition(int index, string headerName, EnumUnits unit, int power, double minVal, double maxVal)
            {
                Index = index;
                HeaderName = headerName;
                Unit = unit;
                Power = power;
                MinVal = minVal;
                MaxVal = maxVal;
            }
            #endregion

            #region Properties

            internal int Index
            {
                get { return m_index; }
                set { m_index = value; }
            }
            internal string HeaderName
            {
                get { return m_headerName; }
                set { m_headerName = value; }
            }

            internal EnumUnits Unit
            {
                get { return m_unit; }
                set { m_unit = value; }
            }

            internal int Power
            {
                get { return m_power; }
                set { m_power = value; }
            }

            internal double MinVal
            {
                get { return m_minVal; }
                set { m_minVal = value; }
            }
            internal double MaxVal
            {
                get { return m_maxVal; }
                set { m_maxVal = value; }
            }
            #endregion
        }
        #endregion
        #endregion
    }
}
