/*
 * BPanel variant that paints itself as a themed tab pane and insets its client area to sit inside
 * that frame. On each paint it asks a shared, lazily built VisualStyleRenderer for the Tab.Pane
 * element, and it skips the themed background when visual styles are unavailable. UseShadow
 * chooses between the full control size and a size from BTabPanel.GetSizeForNoShadow.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BSingleTabPanel : BPanel
    {
        #region Private Members

        private Boolean useShadow = true;

        private static readonly Padding defaultMargin = BDefaultValue.Forms.BSingleTabPanel.BMargin;
        private static readonly Padding defaultPadding = BDefaultValue.Forms.BSingleTabPanel.BPadding;
        private static readonly Size defaultSize = BDefaultValue.Forms.BSingleTabPanel.BSize;

        protected static readonly VisualStyleElement VisualStyleElementCore = VisualStyleElement.Tab.Pane.Normal;
        /// <summary>
        /// Shared by every instance and created on first use by VisualStyleRendererCore.
        /// </summary>
        private static VisualStyleRenderer visualStyleRenderer = null;

        #endregion

        #region Constructor

        public BSingleTabPanel()
        {
        }

        #endregion

        protected static VisualStyleRenderer VisualStyleRendererCore
        {
            get
            {
                // The checks run on every read, so even a cached renderer is withheld while visual
                // styles are off or the element is undefined; callers must handle null.
                if (!Application.RenderWithVisualStyles || !VisualStyleRenderer.IsSupported || !VisualStyleRenderer.IsElementDefined(BSingleTabPanel.VisualStyleElementCore))
                    return null;

                if (BSingleTabPanel.visualStyleRenderer == null)
                    BSingleTabPanel.visualStyleRenderer = new VisualStyleRenderer(BSingleTabPanel.VisualStyleElementCore);

                return BSingleTabPanel.visualStyleRenderer;
            }
        }

        #region Override Methods

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            VisualStyleRenderer renderer = BSingleTabPanel.VisualStyleRendererCore;
            if (renderer != null)
            {
                // The themed frame is drawn from the top-left corner at either the full size or
                // the no-shadow size.
                Size size = this.UseShadow ? this.Size : BTabPanel.GetSizeForNoShadow(this.Size);
                Rectangle rect = new Rectangle(Point.Empty, size);
                renderer.DrawBackground(e.Graphics, rect);
            }
        }

        #endregion

        #region Override Properties

        #region Static

        #region Defaults

        protected override Padding DefaultMargin
        {
            get { return defaultMargin; }
        }

        protected override Padding DefaultPadding
        {
            get { return defaultPadding; }
        }

        protected override Size DefaultSize
        {
            get { return defaultSize; }
        }

        #endregion Defaults

        public override Rectangle DisplayRectangle
        {
            get
            {
                // Insets the client area by the padding plus a frame margin of 4 on the left, 2 on
                // top, and 4 on the right and bottom (8 and 6 in total). Example: a 100x50 panel
                // with padding 3 on every side gives x 7, y 5, width 86 and height 38, the last
                // two then passed through Max(0).
                Int32 x = this.Padding.Left + 4;
                Int32 y = this.Padding.Top + 2;
                Int32 width = (this.Width - this.Padding.Horizontal - 8).Max(0);
                Int32 height = (this.Height -  this.Padding.Vertical - 6).Max(0);

                return new Rectangle(x, y, width, height);
            }
        }

        #endregion Static

        [DefaultValue(true)]
        public virtual Boolean UseShadow
        {
            get { return this.useShadow; }
            // Only stores the flag; the new size is used the next time OnPaint runs.
            set
            {
                this.useShadow = value;
            }
        }

        #endregion Override Properties
    }
}
