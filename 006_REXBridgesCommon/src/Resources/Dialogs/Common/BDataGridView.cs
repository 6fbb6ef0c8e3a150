/*
 * Extends the WinForms grid with a nested paint-suspension counter, designer defaults taken from
 * BDefaultValue, and a lazily resolved BExtension that cells and columns reach through the grid as
 * their parent object. BeginUpdate and EndUpdate must be paired: only the first begin suspends
 * drawing and only the last end resumes it. One static helper maps content alignment to horizontal
 * alignment. The other compares styles while ignoring colors, and BDataGridViewCell uses it to
 * decide when to rebuild its cached read-only style. When an editing control is shown, the grid
 * first clears the editing panel's error text and validates unit controls.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Native;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// Exposes a control that defines common extension properties for the bridge extensions.
    /// </summary>
    public class BDataGridView
      : DataGridView,
        IBExtensionChildObject,
        IBExtensionObject,
        IBExtensionControl
    {

        #region Overridable Defaults 

        /// <summary>
        /// These are read once when the type initializes, and the Default* overrides below return
        /// them, so every instance shares the same designer defaults.
        /// </summary>
        private static readonly Padding _DefaultMargin = BDefaultValue.Forms.BDataGridView.BMargin;

        private static readonly Size _DefaultMaximumSize = BDefaultValue.Forms.BDataGridView.BMaximumSize;

        private static readonly Size _DefaultMinimumSize = BDefaultValue.Forms.BDataGridView.BMinimumSize;

        private static readonly Padding _DefaultPadding = BDefaultValue.Forms.BDataGridView.BPadding;

        private static readonly Size _DefaultSize = BDefaultValue.Forms.BDataGridView.BSize;
        #endregion

        #region Designed

        #region Specialized Accessors 

        /// <summary>
        /// Depth of nested BeginUpdate calls, where zero means drawing is not suspended.
        /// BeginUpdate increments it only once the handle exists, but EndUpdate decrements it
        /// regardless of the handle.
        /// </summary>
        protected virtual int UpdateCountCore
        {
            get
            {
                // Value
                return this._UpdateCountCore;
            }
            set
            {
                // Assert
                this._UpdateCountCore = value;
            }
        }
        #endregion

        #region Storage
        private int _UpdateCountCore;
        #endregion
        #endregion

        #region General Use 

        public BDataGridView()
        {
            // Double buffering reduces flicker when the grid repaints after a suspended update
            // ends.
            this.DoubleBuffered = true;
        }

        /// <summary>
        /// Suspends painting of the control until EndUpdate is called.
        /// </summary>
        public virtual void BeginUpdate()
        {
            // Assert State

            if (this.IsHandleCreated)
            {
                // Assert

                if (this.UpdateCountCore == 0)
                {
                    // REX Suspend Drawing

                    BUser32.BeginUpdate(this);
                }

                // Update Core

                this.UpdateCountCore += 1;
            }
        }

        /// <summary>
        /// Resumes painting of the control.
        /// </summary>
        /// <param name="refresh">
        ///  A value that indicates whether painting of lines occurs on this call to this method.
        /// </param>
        /// <returns>
        ///   true, because update is able to be completed, otherwise false.
        /// </returns>
        public virtual bool EndUpdate(bool refresh)
        {
            // Assert State

            if (this.UpdateCountCore <= 0)
            {
                // Return

                return false;
            }

            // Update Core

            this.UpdateCountCore -= 1;


            // Assert

            if (this.UpdateCountCore == 0)
            {
                // REX Resume Drawing

                BUser32.EndUpdate(this);

                // This is reached only when the counter drops to zero. After two BeginUpdate
                // calls, the first EndUpdate goes from 2 to 1 and returns true without redrawing.
                // The second goes from 1 to 0, resumes drawing here and repaints if requested. A
                // BeginUpdate made before the handle exists leaves the counter at zero, so its
                // matching EndUpdate returns false.
                if (refresh)
                {
                    // Default Redraw

                    this.Refresh();
                }
            }

            // Return

            return true;
        }

        /// <summary>
        /// Resumes painting of the control.
        /// </summary>
        /// <returns>
        ///   true, because update is able to be completed, otherwise false.
        /// </returns>
        public virtual bool EndUpdate()
        {
            // Return

            return this.EndUpdate(true);
        }
        #endregion

        #region Control Members 

        /// <summary>
        /// Called by the Extension setter only when the value actually changes. The lazy lookup in
        /// the getter assigns the field directly and does not call it.
        /// </summary>
        protected virtual void OnExtensionChanged()
        {
        }

        protected override Padding DefaultMargin { get { return BDataGridView._DefaultMargin; } }

        protected override Size DefaultMaximumSize { get { return BDataGridView._DefaultMaximumSize; } }

        protected override Size DefaultMinimumSize { get { return BDataGridView._DefaultMinimumSize; } }

        protected override Padding DefaultPadding { get { return BDataGridView._DefaultPadding; } }

        protected override Size DefaultSize { get { return BDataGridView._DefaultSize; } }
        #endregion
        #region Designed

        #region Accessors 

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual BExtension Extension
        {
            // Resolves the extension on first use through BExtensionControl.FindExtension and
            // caches it. A null result is not cached, so the lookup repeats on later reads.
            get
            {
                // Value

                if (this._Extension == null)
                {
                    // Extension

                    this._Extension = BExtensionControl.FindExtension(this);
                }

                // Value

                return this._Extension;
            }
            set
            {
                // Assert

                if (this._Extension != value)
                {
                    // Extension

                    this._Extension = value;

                    // Notify

                    this.OnExtensionChanged();
                }
            }
        }

        /// <summary>
        /// These members dereference Extension, so they require it to resolve to a non-null value.
        /// </summary>
        [Browsable(false)]
        public virtual REX.Common.REXApplication ThisApplication { get { return this.Extension.ThisApplication; } }

        [Browsable(false)]
        public virtual Autodesk.REX.Common.REXContext ThisContext { get { return this.Extension.ThisContext; } }

        [Browsable(false)]
        public virtual REX.Common.REXExtension ThisExtension { get { return this.Extension; } }
        #endregion
        #region Storage
        private BExtension _Extension;
        #endregion
        #endregion

        #region Extension

        #region Accessors 

        /// <summary>
        /// The grid's own parent in the extension chain, looked up through BExtensionControl on
        /// every read and never cached.
        /// </summary>
        IBExtensionObject IBExtensionChildObject.ExtensionParentObject
        {
            get
            {
                // Value
                return BExtensionControl.FindExtensionParentObject(this);
            }
        }
        #endregion

        #endregion

        #region Static Accessors 

        /// <summary>
        /// Keeps only the horizontal part of the nine positions; for example, MiddleRight and
        /// BottomRight both give Right.
        /// </summary>
        public static HorizontalAlignment GetHorizontalAlignment(DataGridViewContentAlignment contentAlignment)
        {
            switch (contentAlignment)
            {
                case DataGridViewContentAlignment.TopLeft:
                case DataGridViewContentAlignment.MiddleLeft:
                case DataGridViewContentAlignment.BottomLeft:
                    return HorizontalAlignment.Left;
                case DataGridViewContentAlignment.TopCenter:
                case DataGridViewContentAlignment.MiddleCenter:
                case DataGridViewContentAlignment.BottomCenter:
                    return HorizontalAlignment.Center;
                case DataGridViewContentAlignment.TopRight:
                case DataGridViewContentAlignment.MiddleRight:
                case DataGridViewContentAlignment.BottomRight:
                    return HorizontalAlignment.Right;
                // Reached for NotSet or any value outside the nine positions. Debug builds assert,
                // and release builds fall back to Left.
                default:
                    {
                        // Assert Success

                        Debug.Assert(false);
                        return HorizontalAlignment.Left;
                    }
            }
        }
        #endregion

        #region Static General Use 

        /// <summary>
        /// Compares every layout and text attribute except the four colors and Tag. Fonts and
        /// format providers compare by reference, so two equal but separate Font objects count as
        /// different. Two null styles are equal, and a null first style never equals a non-null
        /// second.
        /// </summary>
        public static bool EqualsExceptColorsAndTag(DataGridViewCellStyle cellStyle, DataGridViewCellStyle other)
        {
            // Assert Valid Input
            if (cellStyle == null)
            {
                // Return

                return other == null;
            }

            // Check
            return ((((((((((((cellStyle.Alignment == other.Alignment) &&
              (cellStyle.DataSourceNullValue == other.DataSourceNullValue)) &&
              object.ReferenceEquals(cellStyle.Font, other.Font)) &&
              (cellStyle.Format == other.Format)) &&
              object.ReferenceEquals(cellStyle.FormatProvider,
              other.FormatProvider)) &&
              (cellStyle.IsDataSourceNullValueDefault ==
              other.IsDataSourceNullValueDefault)) &&
              (cellStyle.IsFormatProviderDefault ==
              other.IsFormatProviderDefault)) &&
              (cellStyle.IsNullValueDefault == other.IsNullValueDefault)) &&
              (cellStyle.NullValue == other.NullValue)) &&
              (cellStyle.Padding ==
              other.Padding)) &&
              (cellStyle.WrapMode == other.WrapMode)));
        }
        #endregion
        /// <summary>
        /// Clears the editing panel's error text before each editor is shown, then validates
        /// editors that are unit controls. Both steps happen before base raises
        /// EditingControlShowing, so handlers see the validated state.
        /// </summary>
        protected override void OnEditingControlShowing(DataGridViewEditingControlShowingEventArgs e)
        {
            BExtensionControl.SetErrorText(this, this.EditingPanel, null);

            IBUnitObjectExtensionControl control = e.Control as IBUnitObjectExtensionControl;
            if (control != null)
            {
                control.ValidateControl();
            }

            base.OnEditingControlShowing(e);
        }
    }
}
