#region Using directives

using System;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;
using DisplayDefinition = REX.Common.REXDFM.DisplayDefinition;
using System.Drawing;
using REX.Bridges.Common.Geometry;

#endregion

namespace REX.Bridges.Common.Resources.Dialogs.Common {
    /// <summary>
    /// A column whose cells take values of one unit type. It owns two lazily created borderless
    /// edit boxes, exposed as PaintingControl and ParsingControl.
    /// </summary>
    public class BDataGridViewEditBoxColumn : BDataGridViewColumn<BDataGridViewEditBoxCell> {
        #region Fields

        private DisplayDefinition _UnitsDefinition;
        private BEditBox _PaintingControl;
        private BEditBox _ParsingControl;

        #endregion Fields 

        #region Constructors

        /// <param name="unitType">
        /// A <see cref="BUnitType"/> that specifies the unit type of the values that are
        /// input by the user and displayed in the column's cells.
        /// </param>
        public BDataGridViewEditBoxColumn(BUnitType unitType) {
            UnitType = unitType;
        }

        static BDataGridViewEditBoxColumn() {
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Both helper boxes are parented to the new grid but placed at (-100, -100), outside its
        /// visible area. Reading the properties creates the boxes if they are missing. When the
        /// column leaves its grid, DataGridView is null and the boxes are detached.
        /// </summary>
        protected override void OnDataGridViewChanged() {
            base.OnDataGridViewChanged();
            PaintingControl.Location = new Point(-100, -100);
            PaintingControl.Parent = DataGridView;
            ParsingControl.Location = new Point(-100, -100);
            ParsingControl.Parent = DataGridView;
        }

        #endregion Methods

        #region Properties

        /// <summary>
        /// Gets or sets the number display definition used for displaying the values of the column's cells.
        /// </summary>
        public virtual DisplayDefinition UnitsDefinition {
            get {
                // Taken lazily from the extension's unit bridge for the current UnitType and then
                // cached. It stays null while no extension exists, and a later UnitType change
                // does not refresh it.
                if ((_UnitsDefinition == null) && (Extension != null)) {
                    _UnitsDefinition = Extension.UnitsBridge.GetDisplayDefinition(UnitType);
                }
                return _UnitsDefinition;
            }
            set {
                // Once a definition is set, assigning an equal one does nothing. Otherwise the
                // value goes to this column's cell in every row. SharedRow reads each row without
                // unsharing it.
                if ((_UnitsDefinition == null) || (!_UnitsDefinition.Equals(value))) {
                    _UnitsDefinition = value;
                    if (DataGridView != null) {
                        DataGridViewRowCollection rows = DataGridView.Rows;
                        for (int i = 0; i < rows.Count; i++) {
                            BDataGridViewEditBoxCell cell = rows.SharedRow(i).Cells[Index] as BDataGridViewEditBoxCell;
                            if (cell != null) {
                                cell.UnitsDefinition = value;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets a value that specifies the unit type of the values that are
        /// input by the user and displayed in the column's cells.
        /// </summary>
        /// <value>
        /// A <see cref="BUnitType"/> that represents the unit type represented by the values that are
        /// input by the user and displayed in the column's cells.
        /// The default value is the <see cref="BUnitType.Text"/> mode.
        /// </value>
        public virtual BUnitType UnitType {
            get {
                // Without a typed cell template the column reports Text and ignores sets.
                if (CellTemplateCasted != null) {
                    return CellTemplateCasted.UnitType;
                }
                return BUnitType.Text;
            }
            set {
                if (CellTemplateCasted != null) {
                    CellTemplateCasted.UnitType = value;
                    // Dropping the painting box makes the next PaintingControl access create a new
                    // one.
                    if (_PaintingControl != null) {
                        _PaintingControl.Dispose();
                        _PaintingControl = null;
                    }
                    if (DataGridView != null) {
                        PaintingControl.Location = new Point(-100, -100);
                        PaintingControl.Parent = DataGridView;
                        DataGridViewRowCollection rows = DataGridView.Rows;
                        for (int i = 0; i < rows.Count; i++) {
                            BDataGridViewEditBoxCell cell = rows.SharedRow(i).Cells[Index] as BDataGridViewEditBoxCell;
                            if (cell != null) {
                                cell.UnitType = value;
                            }
                        }
                    }
                }
            }
        }

        public virtual BEditBox PaintingControl {
            get {
                if (_PaintingControl == null) {
                    _PaintingControl = new BEditBox();
                    BDataGridViewEditBoxEditingControl<object>.Initialize(_PaintingControl);
                }
                return _PaintingControl;
            }
        }

        public virtual BEditBox ParsingControl {
            get {
                if (_ParsingControl == null) {
                    _ParsingControl = new BEditBox();
                    BDataGridViewEditBoxEditingControl<object>.Initialize(_ParsingControl);
                }
                return _ParsingControl;
            }
        }

        #endregion Properties
    }
}
