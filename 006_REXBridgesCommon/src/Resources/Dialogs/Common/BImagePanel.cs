/*
 * Panel that shows one image, centred and shrunk to fit inside a 2-pixel inset plus ImagePadding,
 * with a one-pixel border. GetSizedImageCore renders the image into a control-sized bitmap on
 * first paint. That bitmap is cached and discarded whenever the image or the control size changes,
 * so each paint only copies it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BImagePanel
        : BPanel
    {
        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BImagePanel"/> class.
        /// </summary>
        public BImagePanel()
        {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BImagePanel"/> class.
        /// </summary>
        /// <param name="extension">The <see cref="BExtension"/> object that owns this control.</param>
        public BImagePanel(BExtension extension)
            : base(extension)
        {
            Initialize();
        }

        private void Initialize()
        {
            // Repaint on resize and double buffering are turned on only outside design mode.
            if (DesignMode) return;

            ResizeRedraw = true;
            DoubleBuffered = true;
        }

        #endregion

        #region Public Members

        #region Properties

        #region BorderColor

        /// <summary>
        /// The default Color.Empty has alpha 0, so the border is drawn but stays invisible until a
        /// colour is set.
        /// </summary>
        private Color _BorderColor = Color.Empty;

        [DefaultValue("Empty")]
        public virtual Color BorderColor { get { return _BorderColor; } set { _BorderColor = value; } }

        #endregion

        #region Image

        private Image _Image;

        public virtual Image Image
        {
            get
            {
                return _Image;
            }
            set
            {
                if (value != _Image)
                {
                    _Image = value;
                    // Assigning a different image drops the cached bitmap and requests a repaint;
                    // assigning the same reference does nothing.
                    _SizedImage = null;
                    Invalidate();
                }
            }
        }

        #endregion

        #region SizedImage

        private Image _SizedImage;

        protected virtual Image SizedImageCore
        {
            get
            {
                // Built on demand, so assigning null anywhere forces a rebuild on the next read.
                if (_SizedImage == null)
                    SizedImageCore = GetSizedImageCore();

                return _SizedImage;
            }
            set
            {
                _SizedImage = value;
            }
        }

        #endregion

        #region SizedSize

        /// <summary>
        /// Size at which the image was last drawn into the cache.
        /// </summary>
        private Size _SizedSize;

        protected virtual Size SizedSizeCore { get { return _SizedSize; } set { _SizedSize = value; } }

        #endregion

        #region Text

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string Text { get { return base.Text; } set { base.Text = value; } }

        #endregion

        #region ImagePadding

        private Padding _ImagePadding = new Padding(0);

        public virtual Padding ImagePadding { get { return _ImagePadding; } set { _ImagePadding = value; } }

        #endregion

        #endregion

        #endregion

        #region Protected Members

        #region Methods

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // The whole control is filled first. The cached bitmap is then copied at the origin,
            // because it already holds the image at its offset. The border is drawn last at
            // Width-1 by Height-1 so that it stays inside the control.
            e.Graphics.FillRectangle(new SolidBrush(BackColor), 0, 0, Width, Height);
            if (SizedImageCore != null)
                e.Graphics.DrawImage(SizedImageCore, 0, 0);
            e.Graphics.DrawRectangle(new Pen(BorderColor), 0, 0, Width - 1, Height - 1);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // The old cache was laid out for the previous size.
            _SizedImage = null;
        }

        protected virtual Image GetSizedImageCore()
        {
            Image sizedImage = null;
            if (Image != null)
            {
                // The available area keeps 2 pixels on each side, plus ImagePadding.
                int w = Width - 4 - ImagePadding.Horizontal;
                int h = Height - 4 - ImagePadding.Vertical;
                int iw = _SizedImage != null ? SizedSizeCore.Width : Image.Width;
                int ih = _SizedImage != null ? SizedSizeCore.Height : Image.Height;
                int drawWidth = 0;
                int drawHeight = 0;
                int drawX = 0;
                int drawY = 0;
                // If the image fits, it is drawn at its own size, centred in the available area.
                if (w >= iw && h >= ih)
                {
                    drawHeight = Image.Height;
                    drawWidth = Image.Width;
                    drawX = (int)((w - drawWidth) / 2.0);
                    drawY = (int)((h - drawHeight) / 2.0);
                }
                else if (Image.Width > w || Image.Height > h)
                {
                    // If the image is too large, it starts from the clamped size and keeps the
                    // smaller scale so the aspect ratio is preserved. For a 104x54 control without
                    // padding, w=100 and h=50. A 200x50 image gives wScale 0.5 and hScale 1.0, so
                    // it is drawn 100x25 with drawY=(50-25)/2 truncated to 12.
                    drawWidth = Math.Min(w, Image.Width);
                    drawHeight = Math.Min(h, Image.Height);
                    double wScale = drawWidth / (double)Image.Width;
                    double hScale = drawHeight / (double)Image.Height;
                    if (wScale < hScale)
                    {
                        drawHeight = (int)(Image.Height * wScale);
                        drawY = (int)((h - drawHeight) / 2.0);
                    }
                    else
                    {
                        drawWidth = (int)(Image.Width * hScale);
                        drawX = (int)((w - drawWidth) / 2.0);
                    }
                }
                // The bitmap covers the whole control and the inset and left/top padding are added
                // here, so the example above lands at (2, 14, 100, 25).
                sizedImage = new Bitmap(Width, Height);
                using (Graphics graphics = Graphics.FromImage(sizedImage))
                {
                    graphics.SmoothingMode = SmoothingMode.HighQuality;
                    graphics.DrawImage(Image, drawX + 2 + ImagePadding.Left, drawY + 2 + ImagePadding.Top, drawWidth, drawHeight);
                    graphics.Flush();
                }
                SizedSizeCore = new Size(drawWidth, drawHeight);
            }
            return sizedImage;
        }

        #endregion

        #region Events

        protected virtual void OnExtensionChanged()
        {
            // Intentionally left blank.
        }

        #endregion

        #endregion
    }
}
