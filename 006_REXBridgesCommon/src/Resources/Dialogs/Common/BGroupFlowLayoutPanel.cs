/*
 * Draws a group-box style frame line with a caption over a flow panel. The static constructor
 * loads default margin, size and padding values, and the overridden Default properties return
 * them. OnPaintBackground draws only the top frame edge, broken where the caption sits.
 * DisplayRectangle places children inside the padding alone.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
	/// <summary>
	/// Represents a <see cref="FlowLayoutPanel"/> control that implements the <see cref="BFlowLayoutPanel"/> container that provides a layout similar to <see cref="GroupBox"/> but requiers less space.
	/// <seealso cref="BExtensionControl"/>
	/// </summary>
	public class BGroupFlowLayoutPanel : BFlowLayoutPanel
	{
		private static readonly Padding DefaultMarginCore;
		private static readonly Size DefaultMaximumSizeCore;
		private static readonly Size DefaultMinimumSizeCore;
		private static readonly Padding DefaultPaddingCore;
		private static readonly Size DefaultSizeCore;

		public BGroupFlowLayoutPanel()
		{
		}

		/// <summary>
		/// Setting ResizeRedraw makes the caption and frame line repaint whenever the panel is
		/// resized.
		/// </summary>
		public BGroupFlowLayoutPanel(string text)
		{
			this.Text = text;
			this.FlowDirection = FlowDirection.TopDown;
			this.ResizeRedraw = true;
		}

		static BGroupFlowLayoutPanel()
		{
			DefaultMarginCore = BDefaultValue.Forms.BGroupFlowLayoutPanel.BMargin;
			DefaultMaximumSizeCore = BDefaultValue.Forms.BGroupFlowLayoutPanel.BMaximumSize;
			DefaultMinimumSizeCore = BDefaultValue.Forms.BGroupFlowLayoutPanel.BMinimumSize;
			DefaultPaddingCore = BDefaultValue.Forms.BGroupFlowLayoutPanel.BPadding;
			DefaultSizeCore = BDefaultValue.Forms.BGroupFlowLayoutPanel.BSize;
		}

		protected override void OnPaintBackground(PaintEventArgs e)
		{
			base.OnPaintBackground(e);

			SizeF stringSize = e.Graphics.MeasureString(Text, Font);

			// The caption box starts 8 px from the left and 1 px from the top, with the measured
			// text size.
			PointF textPoint = new PointF(8f, 1f);
			RectangleF textRect = new RectangleF(textPoint, stringSize);

			e.Graphics.SetClip(new Rectangle(Point.Empty, Size));
			// Excluding the caption rectangle from the clip breaks the frame line where the text
			// is drawn.
			e.Graphics.ExcludeClip(Rectangle.Ceiling(textRect));

			// The box spans x from -50 to Width+50 and y from 6 to Height+56, so its sides and
			// bottom fall outside the clip. Only the top edge at y=6 is visible.
			Rectangle rectExtra = new Rectangle(-50, 6, Width + 100, Height + 50);
			GroupBoxState state = Enabled ? System.Windows.Forms.VisualStyles.GroupBoxState.Normal : System.Windows.Forms.VisualStyles.GroupBoxState.Disabled;
			GroupBoxRenderer.DrawGroupBox(e.Graphics, rectExtra, state);

			// The clip is reset first because the caption lies inside the excluded rectangle and
			// would otherwise not be drawn.
			e.Graphics.ResetClip();
			e.Graphics.DrawString(Text, Font, new SolidBrush(ForeColor), textPoint);
		}

		protected override Padding DefaultMargin
		{
			get
			{
				return DefaultMarginCore;
			}
		}

		protected override Size DefaultMaximumSize
		{
			get
			{
				return DefaultMaximumSizeCore;
			}
		}

		protected override Size DefaultMinimumSize
		{
			get
			{
				return DefaultMinimumSizeCore;
			}
		}

		protected override Padding DefaultPadding
		{
			get
			{
				return DefaultPaddingCore;
			}
		}

		protected override Size DefaultSize
		{
			get
			{
				return DefaultSizeCore;
			}
		}

		public override Rectangle DisplayRectangle
		{
			get
			{
				// Example: a 200x100 client area with 10 px padding on every side gives (10, 10,
				// 180, 80).
				return new Rectangle(Padding.Left, Padding.Top, ClientSize.Width - Padding.Horizontal, ClientSize.Height - Padding.Vertical);
			}
		}

		[EditorBrowsable(EditorBrowsableState.Always)]
		[Browsable(true)]
		public override string Text
		{
			get
			{ return base.Text; }
			set
			{ base.Text = value; }
		}
	}
}
