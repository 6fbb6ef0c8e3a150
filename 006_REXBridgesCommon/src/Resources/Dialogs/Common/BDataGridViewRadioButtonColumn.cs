/*
 * Keeps one checked row for a column of radio-button cells. Check is the single path that changes
 * the checked row: it sets every cell's Checked flag so only the target row is true, repaints each
 * cell, stores the index and raises CheckedIndexChanged. The CheckedIndex setter and the cells'
 * key and value handling both route through it. UncheckOnSecondClick is read by the cells to
 * decide whether activating an already checked button clears it.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

#endregion

namespace REX.Bridges.Common.Resources.Dialogs.Common {
    #region BDataGridViewRadioButtonColumn class

    public class BDataGridViewRadioButtonColumn : BDataGridViewColumn<BDataGridViewRadioButtonCell> {

        #region Fields

        private EventHandler _CheckedIndexChangedCore;
        private int _CheckedIndex = -1;
        private bool _UncheckOnSecondClick = true;

        #endregion Fields

        #region Constructors

        public BDataGridViewRadioButtonColumn() : base(new BDataGridViewRadioButtonCell()) {
        }

        static BDataGridViewRadioButtonColumn() {
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Calling with the index already stored does nothing and raises no event. Passing -1, or
        /// any index that matches no row, unchecks every cell. For example, with CheckedIndex 2,
        /// Check(5) sets row 5 true and every other row false.
        /// </summary>
        public virtual void Check(int rowIndex) {
            if (rowIndex != _CheckedIndex) {
                // The column must already be in a grid, since DataGridView is used without a null
                // test.
                int rowCount = DataGridView.RowCount;
                for (int i = 0; i < rowCount; i++) {
                    BDataGridViewRadioButtonCell cell = DataGridView.Rows[i].Cells[Index] as BDataGridViewRadioButtonCell;
                    if (cell != null) {
                        if (i == rowIndex) {
                            cell.Checked = true;
                        }
                        else {
                            cell.Checked = false;
                        }
                        DataGridView.InvalidateCell(cell);
                    }
                }
                // The index is stored after the loop and before the event, so handlers read the
                // new value; it is not range-checked.
                _CheckedIndex = rowIndex;
                if (_CheckedIndexChangedCore != null) {
                    _CheckedIndexChangedCore(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Reads through the cell template rather than a row's cell; the template cell returns
        /// false for a negative rowIndex.
        /// </summary>
        public virtual object GetValue(int rowIndex) {
            IBDataGridViewCell cell = CellTemplate as IBDataGridViewCell;
            if (cell != null) {
                return cell.GetValue(rowIndex);
            }
            return null;
        }

        public virtual bool SetValue(int rowIndex, object value) {
            IBDataGridViewCell cell = CellTemplate as IBDataGridViewCell;
            // Returns false when the template does not implement IBDataGridViewCell.
            return (cell != null && cell.SetValue(rowIndex, value));
        }

        public override string ToString() {
            StringBuilder sb = new StringBuilder(64);
            sb.Append("DataGridViewRadioButtonColumn { Name=");
            sb.Append(Name);
            sb.Append(", Index=");
            sb.Append(Index.ToString(System.Globalization.CultureInfo.CurrentCulture));
            sb.Append(" }");
            return sb.ToString();
        }

        #endregion Methods

        #region Events
        /// <summary>
        /// Both events share one delegate field, so a handler added through either one is raised by
        /// Check.
        /// </summary>
        protected event EventHandler CheckedIndexChangedCore {
            add {
                _CheckedIndexChangedCore += value;
            }
            remove {
                _CheckedIndexChangedCore -= value;
            }
        }

        public virtual event EventHandler CheckedIndexChanged {
            add {
                _CheckedIndexChangedCore += value;
            }
            remove {
                _CheckedIndexChangedCore -= value;
            }
        }
        #endregion Events

        #region Properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override DataGridViewCell CellTemplate {
            get {
                return base.CellTemplate;
            }
            set {
                // A null template is allowed; any other cell type is rejected.
                if ((value != null) && !(value is BDataGridViewRadioButtonCell)) {
                    throw new InvalidCastException("DataGridViewTypeColumn_WrongCellTemplateType");
                }
                base.CellTemplate = value;
            }
        }

        /// <summary>
        /// Gets or sets the index of the row whose radio button is checked.
        /// </summary>
        /// <remarks>
        /// An alternate way to check a radio button in the column is to use the
        /// <see cref="BDataGridViewRadioButtonColumn.Check"/> method.
        /// </remarks>
        [DefaultValue(-1)]
        public virtual int CheckedIndex {
            get {
                return _CheckedIndex;
            }
            set {
                // Routing through Check means assigning the current value changes nothing and
                // fires no event.
                Check(value);
            }
        }

        /// <summary>
        /// When true, a space key on the checked cell passes -1 to Check, and a mouse click sets
        /// its value to false.
        /// </summary>
        public virtual bool UncheckOnSecondClick {
            get {
                return _UncheckOnSecondClick;
            }
            set {
                _UncheckOnSecondClick = value;
            }
        }

        /// <summary>
        /// A hard cast; the CellTemplate setter only admits this cell type or null.
        /// </summary>
        private BDataGridViewRadioButtonCell _CellTemplateCasted {
            get {
                return (BDataGridViewRadioButtonCell)CellTemplate;
            }
        }

        #endregion Properties
    }

    #endregion BDataGridViewRadioButtonColumn class
}
