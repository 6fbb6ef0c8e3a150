/*
 * Base for typed grid columns whose template cell setter accepts only a T and whose owner must be
 * a BDataGridView. The column's extension is resolved from the owning grid and pushed onto the
 * template cell. The four ReadOnly* properties front the template's colors: reads come from the
 * template, and writes go to the template and then to this column's cell in every shared row. This
 * gives both existing and later cells the same read-only colors.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// Exposes a control that defines common extension properties for the bridge extensions.
    /// </summary>
    /// <typeparam name="T">
    /// Defined type of BDataGridViewCell to add to the BDataGridView collection of data grid view columns.
    /// </typeparam>
    public abstract class BDataGridViewColumn<T>
      : DataGridViewColumn,
        IBExtensionChildObject,
        IBExtensionObject where T : BDataGridViewCell, new()
    {
        #region Designed

        #region EffectiveCellProperties Accessors 

        /// <summary>
        /// Creates a default T the first time the template is read while unset. It assigns through
        /// the setter below, so the new cell also receives the column's extension.
        /// </summary>
        public override DataGridViewCell CellTemplate
        {
            get
            {
                // Assert

                if (base.CellTemplate == null)
                {
                    // New T

                    this.CellTemplate = new T();
                }

                // Return

                return base.CellTemplate;
            }
            // Accepts only null or a T, and throws an invalid-cast exception for other cell types.
            // Reassigning the current template does nothing. A new template first receives the
            // column's Extension, which may trigger the grid lookup, before it is stored.
            set
            {
                // T

                T tvalue = value as T;

                // Assert

                if (base.CellTemplate != value)
                {
                    // Assert

                    if ((value != null) && (tvalue == null))
                    {
                        // Except

                        BException.ThrowInvalidCastException(
                          "CellTemplate",
                          value.GetType(),
                          typeof(T));
                    }

                    // Extension

                    if (tvalue != null)
                    {
                        tvalue.Extension = this.Extension;
                    }

                    // Assert

                    base.CellTemplate = tvalue;
                }
            }
        }

        /// <summary>
        /// Reading this creates a default template if none is set. It is null only when the stored
        /// template is not a T.
        /// </summary>
        public virtual T CellTemplateCasted { get { return this.CellTemplate as T; } }

        #endregion

        #region Hidden Accessors 

        private BDataGridView _DataGridView { get { return this.DataGridView as BDataGridView; } }
        #endregion
        #region Storage

        private BExtension _Extension;

        private bool _Painting;
        #endregion

        #endregion

        #region General Use 

        /// <summary>
        /// Passes null, which the next constructor replaces with a new T.
        /// </summary>
        public BDataGridViewColumn()
          : this(null)
        {
        }

        /// <summary>
        /// A null template is replaced with a new T, and a non-null one is passed on as given.
        /// </summary>
        public BDataGridViewColumn(BDataGridViewCell cellTemplate)
          : base(cellTemplate ?? new T())
        {
        }
        #endregion
        #region Events 

        protected override void OnDataGridViewChanged()
        {
            // Base Call

            base.OnDataGridViewChanged();

            // OWNING VIEW ASSERT 

            if (this.DataGridView != null && !(this.DataGridView is BDataGridView))
                BException.ThrowInvalidCastException(
                  "DataGridView",
                  this.DataGridView.GetType(),
                  typeof(BDataGridView));
        }
        #endregion

        #region Designed

        #region Accessors 

        [Browsable(false)]
        public virtual BExtension Extension
        {
            // Searches only once the column is in a grid. It assigns through the setter so the
            // found extension also reaches the template cell, whereas the cell's own getter caches
            // without that step.
            get
            {
                // Value

                if (this._Extension == null &&
                    ((IBExtensionChildObject)this).ExtensionParentObject != null)
                {
                    // Extension

                    this.Extension = BExtensionChildObject.FindExtension(this);
                }

                // Value

                return this._Extension;
            }
            // On change, stores the value and copies it to the current template cell. Reading
            // CellTemplate here may create a default T. Cells already in rows are not updated by
            // this setter.
            set
            {
                // Assert

                if (value != this._Extension)
                {
                    // Extension

                    this._Extension = value;

                    // Adjust

                    BDataGridViewCell cell = this.CellTemplate as BDataGridViewCell;

                    // Assert

                    if (cell != null)
                    {
                        // Extension

                        cell.Extension = value;
                    }
                }
            }
        }

        /// <summary>
        /// These dereference Extension, so they need the column to have one.
        /// </summary>
        [Browsable(false)]
        public virtual REX.Common.REXApplication ThisApplication { get { return this.Extension.ThisApplication; } }

        [Browsable(false)]
        public virtual Autodesk.REX.Common.REXContext ThisContext { get { return this.Extension.ThisContext; } }

        [Browsable(false)]
        public virtual REX.Common.REXExtension ThisExtension { get { return this.Extension; } }
        #endregion
        #endregion

        #region Extension Members 

        #region ReadOnlyCell Accessors 

        [DefaultValue("Control")]
        public virtual Color ReadOnlyBackColor
        {
            // Mirrors the template's color, or returns Color.Empty when there is no T template.
            // That matches the Empty meaning of keeping the style color used by the cells.
            get
            {
                // Value

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    // Return

                    return casted.ReadOnlyBackColor;
                }

                // Return

                return Color.Empty;
            }
            // Does nothing if the template is not a T. Otherwise the template is updated first so
            // cells cloned later inherit the color, then each existing row's cell in this column
            // is updated.
            set
            {
                // Assert Success

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    // SharedRow reads rows without unsharing them, so a cell in a row shared by
                    // several indexes is set once per index with the same value. Cells that are
                    // not BDataGridViewCell are skipped. Example: with three rows, the template
                    // plus up to three cells receive the new color.
                    casted.ReadOnlyBackColor = value;


                    // Assert

                    if (this.DataGridView != null)
                    {
                        // DataGridView

                        DataGridViewRowCollection rows = this.DataGridView.Rows;

                        // Foreach

                        for (int i = 0; i < rows.Count; i++)
                        {
                            // Cell

                            BDataGridViewCell cell =
                              rows.SharedRow(i).Cells[this.Index] as BDataGridViewCell;

                            // Assert

                            if (cell != null)
                            {
                                // Set Inherited

                                cell.ReadOnlyBackColor = value;
                            }
                        }
                    }
                }
            }
        }

        [DefaultValue("GrayText")]
        public virtual Color ReadOnlyForeColor
        {
            // Same template-backed read as ReadOnlyBackColor, returning Empty when the template is
            // not a T.
            get
            {
                // Value

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    // Return

                    return casted.ReadOnlyForeColor;
                }

                // Return

                return Color.Empty;
            }
            // Updates the template, then every row's cell in this column through shared rows, and
            // only when the template is a T. Without a grid, only the template changes.
            set
            {
                // Assert Success

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    casted.ReadOnlyForeColor = value;


                    // Assert

                    if (this.DataGridView != null)
                    {
                        // DataGridView

                        DataGridViewRowCollection rows = this.DataGridView.Rows;

                        // Foreach

                        for (int i = 0; i < rows.Count; i++)
                        {
                            // Cell

                            BDataGridViewCell cell =
                              rows.SharedRow(i).Cells[this.Index] as BDataGridViewCell;

                            // Assert

                            if (cell != null)
                            {
                                // Set Inherited

                                cell.ReadOnlyForeColor = value;
                            }
                        }
                    }
                }
            }
        }

        [DefaultValue("")]
        public virtual Color ReadOnlySelectionBackColor
        {
            get
            {
                // Value

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    // Return

                    return casted.ReadOnlySelectionBackColor;
                }

                // Return

                return Color.Empty;
            }
            // Empty, the default, lets read-only cells keep the grid's selection back color. The
            // value flows to the template and then to existing cells in the same way as the other
            // colors.
            set
            {
                // Assert Success

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    casted.ReadOnlySelectionBackColor = value;


                    // Assert

                    if (this.DataGridView != null)
                    {
                        // DataGridView

                        DataGridViewRowCollection rows = this.DataGridView.Rows;

                        // Foreach

                        for (int i = 0; i < rows.Count; i++)
                        {
                            // Cell

                            BDataGridViewCell cell =
                              rows.SharedRow(i).Cells[this.Index] as BDataGridViewCell;

                            // Assert

                            if (cell != null)
                            {
                                // Set Inherited

                                cell.ReadOnlySelectionBackColor = value;
                            }
                        }
                    }
                }
            }
        }

        [DefaultValue("")]
        public virtual Color ReadOnlySelectionForeColor
        {
            get
            {
                // Value

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    // Return

                    return casted.ReadOnlySelectionForeColor;
                }

                // Return

                return Color.Empty;
            }
            // With the default Empty, selected read-only text keeps the grid's selection fore
            // color. Otherwise this color replaces it in each cell's read-only style when that
            // style is built.
            set
            {
                // Assert Success

                if (this.CellTemplateCasted != null)
                {
                    // Value

                    T casted = this.CellTemplateCasted;

                    casted.ReadOnlySelectionForeColor = value;
                    // Assert

                    if (this.DataGridView != null)
                    {
                        // DataGridView

                        DataGridViewRowCollection rows = this.DataGridView.Rows;

                        // Foreach

                        for (int i = 0; i < rows.Count; i++)
                        {
                            // Cell

                            BDataGridViewCell cell =
                              rows.SharedRow(i).Cells[this.Index] as BDataGridViewCell;

                            // Assert

                            if (cell != null)
                            {
                                // Set Inherited

                                cell.ReadOnlySelectionForeColor = value;
                            }
                        }
                    }
                }
            }
        }
        #endregion

        #region Extension Accessors 

        /// <summary>
        /// The cast holds because OnDataGridViewChanged rejects other grid types. Before the column
        /// is added the result is null, and Extension skips its lookup.
        /// </summary>
        IBExtensionObject IBExtensionChildObject.ExtensionParentObject
        {
            get
            {
                // Value
                return (BDataGridView)this.DataGridView;
            }
        }
        #endregion

        #endregion

        /// <summary>
        /// Plain stored flag; setting it changes nothing else in this class.
        /// </summary>
        public virtual bool Painting
        {
            get
            {
                // Value
                return this._Painting;
            }
            set
            {
                // Assert
                this._Painting = value;
            }
        }
    }
}
