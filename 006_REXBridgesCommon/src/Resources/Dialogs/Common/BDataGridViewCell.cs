/*
 * Base for grid cells that may only belong to a BDataGridView and that paint with a separate
 * read-only style. The sealed Paint swaps in a cached read-only style for read-only cells, then
 * hands off to the overridable OnPaint. The cache is built from the cell's four ReadOnly* colors,
 * where Color.Empty means keep the underlying color. It is rebuilt during painting when the grid
 * supplies a style whose non-color attributes differ. The extension comes from the owning grid
 * once the cell is attached, unless it was set directly, as the column does for its template.
 */
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// Exposes a class that defines common properties for the controlled BDataGridView.
    /// </summary>
    public abstract class BDataGridViewCell
      : DataGridViewCell,
        IBExtensionChildObject,
        IBExtensionObject
    {
        #region General Use 

        public BDataGridViewCell()
          : base()
        {
        }
        #endregion
        #region Events 

        /// <summary>
        /// Occurs when the DataGridView property changes.
        /// </summary>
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

        /// <summary>
        /// Default drawing step that Paint calls with the possibly replaced style. Derived cells
        /// override this to draw their content and can call it for standard rendering.
        /// </summary>
        protected virtual void OnPaint(
           Graphics graphics,
           Rectangle clipBounds,
           Rectangle cellBounds,
           int rowIndex,
           DataGridViewElementStates cellState,
           object value,
           object formattedValue,
           string errorText,
           DataGridViewCellStyle cellStyle,
           DataGridViewAdvancedBorderStyle advancedBorderStyle,
           DataGridViewPaintParts paintParts)
        {
            // Base Call

            base.Paint(
              graphics,
              clipBounds,
              cellBounds,
              rowIndex,
              cellState,
              value,
              formattedValue,
              errorText,
              cellStyle,
              advancedBorderStyle,
              paintParts);
        }

        /// <summary>
        /// Sealed so every derived cell goes through the read-only substitution, while
        /// non-read-only cells get cellStyle unchanged. For a read-only cell, the cache is kept
        /// when the incoming style matches it in everything but colors. Otherwise the incoming
        /// style is cloned, overlaid with each non-empty read-only color, and becomes the new
        /// cache. Example: the grid changes the font, so the clone carries the new font plus
        /// Control back and GrayText fore colors, and later paints with that font reuse it.
        /// </summary>
        sealed protected override void Paint(
           Graphics graphics,
           Rectangle clipBounds,
           Rectangle cellBounds,
           int rowIndex,
           DataGridViewElementStates cellState,
           object value,
           object formattedValue,
           string errorText,
           DataGridViewCellStyle cellStyle,
           DataGridViewAdvancedBorderStyle advancedBorderStyle,
           DataGridViewPaintParts paintParts)
        {
            // Style

            if ((cellState & DataGridViewElementStates.ReadOnly) == DataGridViewElementStates.ReadOnly)
            {
                // Style Equal

                if (!BDataGridView.EqualsExceptColorsAndTag(cellStyle, this.ReadOnlyCellStyleCore))
                {
                    // Clone

                    DataGridViewCellStyle newStyle = cellStyle.Clone();

                    // Back Color

                    Color backColor = this.ReadOnlyBackColor;

                    // An Empty read-only color leaves the cloned style's own color in place. With
                    // the default Empty selection colors, selected read-only cells keep the grid's
                    // selection colors.
                    if (!backColor.IsEmpty)
                    {
                        // Set

                        newStyle.BackColor = this.ReadOnlyBackColor;
                    }

                    // Fore Color

                    Color foreColor = this.ReadOnlyForeColor;

                    if (!foreColor.IsEmpty)
                    {
                        // Set

                        newStyle.ForeColor = this.ReadOnlyForeColor;
                    }

                    // Selection Back Color

                    Color selectionBackColor = this.ReadOnlySelectionBackColor;

                    if (!selectionBackColor.IsEmpty)
                    {
                        // Set

                        newStyle.SelectionBackColor = this.ReadOnlySelectionBackColor;
                    }

                    // Selection Fore Color

                    Color selectionForeColor = this.ReadOnlySelectionForeColor;

                    if (!selectionForeColor.IsEmpty)
                    {
                        // Set

                        newStyle.SelectionForeColor = this.ReadOnlySelectionForeColor;
                    }

                    // Assign

                    this._ReadOnlyCellStyle = newStyle;
                }

                // Replace

                cellStyle = this.ReadOnlyCellStyleCore;
            }
            // Paint

            this.OnPaint(
              graphics,
              clipBounds,
              cellBounds,
              rowIndex,
              cellState,
              value,
              formattedValue,
              errorText,
              cellStyle,
              advancedBorderStyle,
              paintParts);
        }
        #endregion
        #region Designed

        #region Accessors 

        [Browsable(false)]
        public virtual BExtension Extension
        {
            // Searches only after the cell is attached, because the parent object is the owning
            // BDataGridView. Before that it returns whatever was set, possibly null. A found value
            // is cached.
            get
            {
                // Value

                if (this._Extension == null &&
                    ((IBExtensionChildObject)this).ExtensionParentObject != null)
                {
                    // Extension

                    this._Extension = BExtensionChildObject.FindExtension(this);
                }

                // Return

                return this._Extension;
            }
            // Stores the value without notification or further propagation. BDataGridViewColumn
            // uses this to hand its extension to its template cell.
            set
            {
                // Extension

                this._Extension = value;
            }
        }
        #endregion
        #region Storage
        private BExtension _Extension;
        #endregion
        #endregion

        #region ReadOnly Cell Extension 

        #region Accessors 

        /// <summary>
        /// The setters here only store the color, and ReadOnlyCellStyleCore reads these values when
        /// it builds the cached style.
        /// </summary>
        [DefaultValue("Control")]
        public virtual Color ReadOnlyBackColor
        {
            get
            {
                // Value
                return this._ReadOnlyBackColor;
            }
            set
            {
                // Set
                this._ReadOnlyBackColor = value;
            }
        }

        [DefaultValue("GrayText")]
        public virtual Color ReadOnlyForeColor
        {
            get
            {
                // Value
                return this._ReadOnlyForeColor;
            }
            set
            {
                // Set
                this._ReadOnlyForeColor = value;
            }
        }

        [DefaultValue("")]
        public virtual Color ReadOnlySelectionBackColor
        {
            get
            {
                // Value
                return this._ReadOnlySelectionBackColor;
            }
            set
            {
                // Set
                this._ReadOnlySelectionBackColor = value;
            }
        }

        [DefaultValue("")]
        public virtual Color ReadOnlySelectionForeColor
        {
            get
            {
                // Value
                return this._ReadOnlySelectionForeColor;
            }
            set
            {
                // Set
                this._ReadOnlySelectionForeColor = value;
            }
        }

        /// <summary>
        /// Builds the read-only style lazily from a clone of the cell's own Style, which leaves the
        /// original untouched, and overlays each non-empty read-only color. With the defaults, the
        /// clone gets Control back and GrayText fore colors and keeps its selection colors. The
        /// result is cached, and Paint may replace it.
        /// </summary>
        protected virtual DataGridViewCellStyle ReadOnlyCellStyleCore
        {
            get
            {
                // Assert Cached

                if (this._ReadOnlyCellStyle == null)
                {
                    // Adjustments

                    DataGridViewCellStyle newCellStyle = this.Style.Clone();

                    // Back Color

                    if (this.ReadOnlyBackColor != Color.Empty)
                    {
                        // Set

                        newCellStyle.BackColor = this.ReadOnlyBackColor;
                    }

                    // Fore Color
                    if (this.ReadOnlyForeColor != Color.Empty)
                    {
                        // Set

                        newCellStyle.ForeColor = this.ReadOnlyForeColor;
                    }

                    // Selection Back Color

                    if (this.ReadOnlySelectionBackColor != Color.Empty)
                    {
                        // Set

                        newCellStyle.SelectionBackColor = this.ReadOnlySelectionBackColor;
                    } // Selection Fore Color

                    if (this.ReadOnlySelectionForeColor != Color.Empty)
                    {
                        // Set

                        newCellStyle.SelectionForeColor = this.ReadOnlySelectionForeColor;
                    }// Cache

                    this._ReadOnlyCellStyle = newCellStyle;
                }

                // Return

                return this._ReadOnlyCellStyle;
            }
        }

        /// <summary>
        /// These dereference Extension, so they need a resolvable extension.
        /// </summary>
        [Browsable(false)]
        public virtual REX.Common.REXApplication ThisApplication { get { return this.Extension.ThisApplication; } }

        [Browsable(false)]
        public virtual Autodesk.REX.Common.REXContext ThisContext { get { return this.Extension.ThisContext; } }

        [Browsable(false)]
        public virtual REX.Common.REXExtension ThisExtension { get { return this.Extension; } }
        #endregion
        #region Storage
        /// <summary>
        /// These defaults match the DefaultValue attributes: system Control and GrayText for normal
        /// text, and Empty selection colors that keep the style's own.
        /// </summary>
        private Color _ReadOnlyBackColor = SystemColors.Control;

        private Color _ReadOnlyForeColor = SystemColors.GrayText;

        private Color _ReadOnlySelectionForeColor = Color.Empty;

        private Color _ReadOnlySelectionBackColor = Color.Empty;

        /// <summary>
        /// Cache shared by ReadOnlyCellStyleCore and Paint, and null until first built.
        /// </summary>
        private DataGridViewCellStyle _ReadOnlyCellStyle;
        #endregion
        #endregion

        #region Static Support 

        /// <summary>
        /// Unlike ReadOnlyCellStyleCore, this sets all five attributes, ignores any cell's
        /// ReadOnly* colors, and modifies the given style in place. It creates a style only for
        /// null input and returns the same instance. The selection fore color is the darkened
        /// highlight text, falling back to the lightened one when darkening returns the same color.
        /// </summary>
        public static DataGridViewCellStyle ApplyReadOnlyStyle(DataGridViewCellStyle style)
        {
            // Assert Null
            if (style == null)
            {
                style = new DataGridViewCellStyle();
            }

            // Assign Disabled BackColor
            style.BackColor = SystemColors.Control;

            // Assign Disabled Font
            style.Font = Control.DefaultFont;

            // Assign Disabled ForeColor
            style.ForeColor = SystemColors.GrayText;

            // Assign Disabled SelectionBackColor
            style.SelectionBackColor = SystemColors.Highlight;

            // Define Disabled SelectionForeColor
            Color cContrast = ControlPaint.Dark(SystemColors.HighlightText);

            // Assert Contrast Exist
            style.SelectionForeColor = cContrast == SystemColors.HighlightText ?
              ControlPaint.Light(SystemColors.HighlightText) : cContrast;

            // Return
            return style;
        }
        #endregion

        #region Extension 

        #region Accessors 

        /// <summary>
        /// The cast holds because OnDataGridViewChanged rejects other grid types. A detached cell
        /// yields null, which keeps Extension from searching.
        /// </summary>
        IBExtensionObject IBExtensionChildObject.ExtensionParentObject
        {
            get
            {
                // Value

                return ((BDataGridView)this.DataGridView);
            }
        }
        #endregion

        #endregion
    }
}
