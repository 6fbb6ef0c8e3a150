/*
 * Configures a column of BDataGridViewComboBoxCell cells. Changes to unit type, units definition
 * and drop-down style are pushed into the template cell, or into each row's cell through
 * SharedRow. Each column owns two hidden BComboBox controls that all its cells share:
 * PaintingControl, which cells render into bitmaps, and ParsingControl, which cells reconfigure
 * before every format or parse. Both are created lazily and kept parented to the grid off-screen.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Common
{
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using DisplayDefinition = REX.Common.REXDFM.DisplayDefinition;

/// <summary>
/// Represents a <see cref="DataGridViewComboBoxColumn" /> prepared with number, length, slope, direction and angles.
/// This column can display a <see cref="DataGridViewComboBoxCell" /> in each row, and is therefore represented by a header cell
/// in the column itself.
/// </summary>
public class BDataGridViewComboBoxColumn : BDataGridViewColumn<BDataGridViewComboBoxCell>
{
    #region >--------------------------- Constructors ---------------------------<

    private DisplayDefinition _unitsDefinition = null;
    /// <summary>
    /// Shared by every cell's OnPaint and guarded by the column's Painting flag; it is recreated
    /// when UnitType changes.
    /// </summary>
    private BComboBox _paintingControl = null;
    private BComboBox _parsingControl = null;

    /// <summary>
    /// Initializes a new instance of the <see cref="BDataGridViewComboBoxColumn" /> class.
    /// </summary>
    public BDataGridViewComboBoxColumn(BUnitType unitType)
        : base()
    {
        // The setter only acts when a template cell exists.
        this.UnitType = unitType;
    }

    #endregion

    #region >--------------------------- Members ---------------------------<

    /// <summary>
    /// Fired when the underlying datagridview changes.
    /// </summary>
    protected override void OnDataGridViewChanged()
    {
        base.OnDataGridViewChanged();
        // Re-parents both hidden controls to the new grid at (-100, -100), so they have a parent
        // but stay out of view.
        this.PaintingControl.Location = new Point(-100, -100);
        this.PaintingControl.Parent = this.DataGridView;
        this.ParsingControl.Location = new Point(-100, -100);
        this.ParsingControl.Parent = this.DataGridView;
    }

    /// <summary>
    /// Gets or sets the drop-down style of the cells of this column.
    /// </summary>
    public virtual ComboBoxStyle ComboBoxStyle
    {
        get
        {
            // Falls back to DropDown when there is no template cell.
            return (this.CellTemplateCasted != null) ? this.CellTemplateCasted.ComboBoxStyle : ComboBoxStyle.DropDown;
        }
        set
        {
            if (this.CellTemplateCasted != null)
            {
                this.CellTemplateCasted.ComboBoxStyle = value;
                if (this.DataGridView != null)
                {
                    var rows = this.DataGridView.Rows;
                    for (int i = 0; i < rows.Count; i++)
                    {
                        // SharedRow reads each row without unsharing it, so the setting is applied
                        // to cell instances that shared rows may reuse.
                        BDataGridViewComboBoxCell cell = rows.SharedRow(i).Cells[this.Index] as BDataGridViewComboBoxCell;
                        if (cell != null)
                        {
                            cell.ComboBoxStyle = value;
                        }
                    }
                }
            }
        }
    }

    public virtual DisplayDefinition UnitsDefinition
    {
        get
        {
            // Loaded lazily from UnitsBridge, as in the cell.
            if (this._unitsDefinition == null && this.Extension != null)
            {
                this._unitsDefinition = this.Extension.UnitsBridge.GetDisplayDefinition(this.UnitType);
            }
            return this._unitsDefinition;
        }
        set
        {
            // A new definition is pushed to each row's cell only when it differs from the current
            // one.
            if (this._unitsDefinition == null || !this._unitsDefinition.Equals(value))
            {
                this._unitsDefinition = value;
                if (this.DataGridView != null)
                {
                    var rows = this.DataGridView.Rows;
                    for (int i = 0; i < rows.Count; i++)
                    {
                        BDataGridViewComboBoxCell cell = rows.SharedRow(i).Cells[this.Index] as BDataGridViewComboBoxCell;
                        if (cell != null)
                        {
                            cell.UnitsDefinition = value;
                        }
                    }
                }
            }
        }
    }

    public virtual BUnitType UnitType
    {
        get
        {
            // Falls back to Text when there is no template cell.
            return (this.CellTemplateCasted != null) ? this.CellTemplateCasted.UnitType : BUnitType.Text;
        }
        set
        {
            if (this.CellTemplateCasted != null)
            {
                this.CellTemplateCasted.UnitType = value;
                // The painting control is disposed, then recreated through the PaintingControl
                // getter when a grid is attached; ParsingControl is kept.
                if (this._paintingControl != null)
                {
                    this._paintingControl.Dispose();
                    this._paintingControl = null;
                }
                if (this.DataGridView != null)
                {
                    this.PaintingControl.Location = new Point(-100, -100);
                    this.PaintingControl.Parent = this.DataGridView;
                    var rows = this.DataGridView.Rows;
                    for (int i = 0; i < rows.Count; i++)
                    {
                        BDataGridViewComboBoxCell cell = rows.SharedRow(i).Cells[this.Index] as BDataGridViewComboBoxCell;
                        if (cell != null)
                        {
                            cell.UnitType = value;
                        }
                    }
                }
            }
        }
    }

    public virtual BComboBox PaintingControl
    {
        get
        {
            // Created on first use and run through the editing-control initializer once.
            if (this._paintingControl == null)
            {
                this._paintingControl = new BComboBox();
                BDataGridViewComboBoxEditingControl<object>.Initialize(this._paintingControl);
            }
            return this._paintingControl;
        }
    }

    public virtual BComboBox ParsingControl
    {
        get
        {
            // Also created on first use; GetFormattedValue and ParseFormattedValue reconfigure it
            // for each cell before calling it.
            if (this._parsingControl == null)
            {
                this._parsingControl = new BComboBox();
                BDataGridViewComboBoxEditingControl<object>.Initialize(this._parsingControl);
            }
            return this._parsingControl;
        }
    }

    #endregion
}
}
