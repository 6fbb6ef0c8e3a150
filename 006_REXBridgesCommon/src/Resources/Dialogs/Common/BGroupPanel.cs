/*
 * Draws a group-box frame with a caption on a panel, with only the frame's top line visible, and
 * takes its default sizes and padding from BDefaultValue.Forms.BGroupPanel. The caption is painted
 * last, into a gap that the clip keeps free of the frame line.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    /// <summary>
    /// Represents a <see cref="BGroupPanel"/> control that can host other controls.
    /// </summary>
    public class BGroupPanel : BPanel
    {
        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BGroupPanel"/> class.
        /// </summary>
        public BGroupPanel()
            : base()
        {
            // Intentionally left blank.
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BGroupPanel"/> class.
        /// </summary>
        /// <param name="text">The string to be displayed as text.</param>
        public BGroupPanel(string text)
            : this()
        {
            this.Text = text;
            // The frame is drawn from the control's full size, so the whole surface has to repaint
            // on resize.
            this.ResizeRedraw = true;
        }

        #endregion

        #region Control Overrides

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            base.OnPaintBackground(e);

            // The caption gap is the measured text box at (8,1). ExcludeClip rounds it outward
            // with Rectangle.Ceiling, so the frame line stays out of every pixel the text touches.
            SizeF textSize = e.Graphics.MeasureString(this.Text, this.Font);
            PointF textLocation = new PointF(8, 1);
            RectangleF textBounds = new RectangleF(textLocation, textSize);
            e.Graphics.SetClip(new Rectangle(Point.Empty, this.Size));
            e.Graphics.ExcludeClip(Rectangle.Ceiling(textBounds));

            // The box is oversized so its other edges fall outside the control. Starting at x=-50
            // with Width+100, the side edges are cut off, and with Height+50 so is the bottom
            // edge, leaving only the top line at y=6. For Width 200 the box spans x=-50 to 250.
            Rectangle bounds = new Rectangle(-50, 6, this.Width + 100, this.Height + 50);
            GroupBoxState state = (this.Enabled) ? GroupBoxState.Normal : GroupBoxState.Disabled;
            GroupBoxRenderer.DrawGroupBox(e.Graphics, bounds, state);

            // The clip is reset first because the caption lies inside the excluded area and would
            // otherwise not be drawn.
            e.Graphics.ResetClip();
            e.Graphics.DrawString(Text, this.Font, new SolidBrush(ForeColor), textLocation);
        }

        #endregion

        #region Auto Properties

        private static readonly Padding BMargin = BDefaultValue.Forms.BGroupPanel.BMargin;
        private static readonly Size BMaximumSize = BDefaultValue.Forms.BGroupPanel.BMaximumSize;
        private static readonly Size BMinimumSize = BDefaultValue.Forms.BGroupPanel.BMinimumSize;
        private static readonly Padding BPadding = BDefaultValue.Forms.BGroupPanel.BPadding;
        private static readonly Size BSize = BDefaultValue.Forms.BGroupPanel.BSize;

        protected override Padding DefaultMargin
        {
            get { return BMargin; }
        }

        protected override Size DefaultMaximumSize
        {
            get { return BMaximumSize; }
        }

        protected override Size DefaultMinimumSize
        {
            get { return BMinimumSize; }
        }

        protected override Padding DefaultPadding
        {
            get { return BPadding; }
        }

        protected override Size DefaultSize
        {
            get { return BSize; }
        }

        public override Rectangle DisplayRectangle
        {
            // The child layout area is the client area minus Padding. For example, a 200x100
            // client with padding 10 on every side gives (10, 10, 180, 80).
            get { return new Rectangle(this.Padding.Left, this.Padding.Top, this.ClientSize.Width - this.Padding.Horizontal, this.ClientSize.Height - this.Padding.Vertical); }
        }

        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text { get { return base.Text; } set { base.Text = value; } }

        #endregion
    }
}
