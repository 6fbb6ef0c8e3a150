/*
 * Extends the single-image panel with a strip of clickable thumbnails above the main view when it
 * holds two or more images. Every add, insert, remove or clear updates ImagesCore and ToolTipTexts
 * at the same positions and then calls PresetBoundsAndPadding. That method sizes the strip for the
 * current width and pushes the main image down by the strip height. Clicking a thumbnail assigns
 * Image, which is the selection, and hovering shows the tooltip text stored for that index.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public partial class BImagesPanel
        : BImagePanel
    {
        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BImagesPanel"/> class.
        /// </summary>
        public BImagesPanel()
            : base()
        {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BImagesPanel"/> class.
        /// </summary>
        /// <param name="extension">The <see cref="BExtension"/> object that owns this control.</param>
        public BImagesPanel(BExtension extension)
            : base(extension)
        {
            Initialize();
        }

        private void Initialize()
        {
            //Intentionally left blank.
        }

        #endregion

        #region Public Members

        #region Methods

        public virtual void Add(Image image)
        {
            Add((IEnumerable<Image>)new Image[] { image });
        }

        public virtual void Add(IEnumerable<Image> images)
        {
            // The count before adding tells whether the panel was empty; if so, the first image
            // becomes the selection.
            int count = Images.Count;

            // A null sequence adds nothing, but the layout is still recomputed. Each image gets an
            // empty tooltip text at the same index.
            if (images != null)
            {
                foreach (Image image in images)
                {
                    ImagesCore.Add(image);
                    ToolTipTexts.Add(string.Empty);
                }
            }

            PresetBoundsAndPadding();

            if (count < 1 && Images.Count > 0)
                Image = Images[0];
        }

        public virtual void Add(params Image[] images)
        {
            Add((IEnumerable<Image>)images);
        }

        public virtual void Clear()
        {
            ImagesCore.Clear();
            ToolTipTexts.Clear();
            PresetBoundsAndPadding();
        }

        public virtual void Insert(int index, Image image)
        {
            Insert(index, (IEnumerable<Image>)new Image[] { image });
        }

        public virtual void Insert(int index, IEnumerable<Image> images)
        {
            // Each image goes in after the previous one, so order is kept: inserting a, b at 1
            // into x, y gives x, a, b, y. The selection is not changed.
            foreach (Image image in images)
            {
                ImagesCore.Insert(index, image);
                ToolTipTexts.Insert(index, string.Empty);
                index++;
            }
            PresetBoundsAndPadding();
        }

        public virtual void Insert(int index, params Image[] images)
        {
            Insert(index, (IEnumerable<Image>)images);
        }

        public virtual void Remove(Image image)
        {
            Remove((IEnumerable<Image>)new Image[] { image });
        }

        public virtual void Remove(IEnumerable<Image> images)
        {
            int index;
            foreach (Image image in images)
            {
                // The index is read before removal so the tooltip text at the matching position is
                // removed; afterwards IndexOf would no longer find the image.
                index = Images.IndexOf(image);
                ImagesCore.Remove(image);
                ToolTipTexts.RemoveAt(index);
            }
            PresetBoundsAndPadding();
        }

        public virtual void Remove(params Image[] images)
        {
            Remove((IEnumerable<Image>)images);
        }

        protected virtual void PresetBoundsAndPadding()
        {
            if (Images.Count > 1)
            {
                // With default 104x104 cells, 3 images, Width 316 and no horizontal padding:
                // tt=312 and tr=312/312=1, so there is one row and tp=104. The strip becomes (2,
                // ImagePaddingTop+2, 312, 104), and the main image's top padding becomes
                // ImagePaddingTop+104.
                int tw = ThumbnailSize.Width + ThumbnailMargin.Horizontal;
                int th = ThumbnailSize.Height + ThumbnailMargin.Vertical;
                int tt = tw * Images.Count;
                double tr = (double)tt / (double)(Width - 4 - ImagePadding.Horizontal);
                int tp = th * (int)Math.Ceiling(tr);
                ThumbnailBoundsCore = new Rectangle(ImagePadding.Left + 2, ImagePaddingTop + 2, Width - 4, tp);
                ImagePadding = new Padding(ImagePadding.Left, ImagePaddingTop + tp, ImagePadding.Right, ImagePadding.Bottom);
            }
            else
            {
                // With zero or one image there is no strip. ImagePadding is reset to the top
                // offset alone, which clears any left, right or bottom padding.
                ThumbnailBoundsCore = Rectangle.Empty;
                ImagePadding = new Padding(0, ImagePaddingTop, 0, 0);
            }
            // The cached bitmap was laid out in the old padding, so the next paint rebuilds it.
            SizedImageCore = null;
        }

        public virtual int GetIndex(Point point)
        {
            int result = -1;
            // Offsets inside the strip are divided by the cell size. Continuing the example, point
            // (120, 50) gives column 1, row 0 and index 0*3+1 = 1. Cells past the last image
            // return -1.
            if (ThumbnailBounds.Contains(point))
            {
                int iw = ThumbnailSize.Width + ThumbnailMargin.Horizontal;
                int ih = ThumbnailSize.Height + ThumbnailMargin.Vertical;
                int mx = point.X - ThumbnailBounds.X;
                int my = point.Y - ThumbnailBounds.Y;
                int wi = ThumbnailBounds.Width / iw;
                int hi = ThumbnailBounds.Height / ih;
                int x = mx / iw;
                int y = my / ih;
                result = y * wi + x;
                if (result >= Images.Count)
                    result = -1;
            }
            return result;
        }

        public virtual Rectangle GetBounds(int index)
        {
            Rectangle bounds = Rectangle.Empty;
            // Returns an empty rectangle unless there are at least two images and the index is in
            // range.
            if (Images.Count > 1 && index > -1 && index < Images.Count)
            {
                int iw = ThumbnailSize.Width + ThumbnailMargin.Horizontal;
                int ih = ThumbnailSize.Height + ThumbnailMargin.Vertical;
                int wi = ThumbnailBounds.Width / iw;
                int hi = ThumbnailBounds.Height / ThumbnailSize.Height;
                // The column is the index modulo the columns per row, and the row is the index
                // divided by it. The rectangle is inset by the margin, so its size equals
                // ThumbnailSize. For index 2 with 3 columns, zero left padding and ImagePaddingTop
                // 0, this gives (214, 6, 96, 96).
                int x = (index % wi) * iw;
                int y = (index / wi) * ih;
                bounds = new Rectangle(x + ThumbnailBounds.Left + ThumbnailMargin.Left, y + ThumbnailBounds.Top + ThumbnailMargin.Top, iw - ThumbnailMargin.Horizontal, ih - ThumbnailMargin.Vertical);
            }
            return bounds;
        }

        protected virtual int GetSelectedIndexCore()
        {
            int result = -1;
            int i = -1;
            // Compares references and returns the first position holding the current Image, or -1
            // when Image is null or not in the list.
            foreach (Image image in ImagesCore)
            {
                i++;
                if (Image == image)
                {
                    result = i;
                    break;
                }
            }
            return result;
        }

        protected virtual void SetSelectedIndexCore(int value)
        {
            // Goes through the Image setter so the cache is reset and the control repaints. The
            // value must be a valid index.
            Image = Images[value];
        }

        public virtual void SetToolTipText(int index, string value)
        {
            // The texts are index-aligned with Images, so the index names the image the tip
            // belongs to.
            ToolTipTexts[index] = value;
        }

        public virtual string GetToolTipText(int index)
        {
            return ToolTipTexts[index];
        }

        #endregion

        #region Control Overrides

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            // A click outside any thumbnail leaves the selection unchanged.
            int index = GetIndex(e.Location);
            if (index > -1)
            {
                Image = Images[index];
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (ToolTipCore != null)
            {
                ToolTipCore.Hide(this);
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (ToolTipCore != null)
            {
                // The position is taken from the current cursor and converted to client
                // coordinates.
                Point mousePosition = PointToClient(MousePosition);
                int index = GetIndex(mousePosition);
                if (index > -1)
                {
                    string toolTipText = GetToolTipText(index);
                    if (!string.IsNullOrEmpty(toolTipText))
                    {
                        // The tip is shown 24 pixels below the cursor. Over a thumbnail with empty
                        // text nothing is shown or hidden, so an earlier tip may stay visible.
                        mousePosition = new Point(mousePosition.X, mousePosition.Y + 24);
                        ToolTipCore.Show(toolTipText, this, mousePosition);
                    }
                }
                else
                {
                    ToolTipCore.Hide(this);
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // Thumbnails are painted over the base image and border only when a strip exists. The
            // selected one uses the selected fill and border colours.
            if (Images.Count > 1)
            {
                int selectedIndex = GetSelectedIndexCore();
                int i = -1;
                Brush tb = new SolidBrush(ThumbnailBackgroundColor);
                Pen tp = new Pen(ThumbnailBorderColor);
                Brush stb = new SolidBrush(SelectedThumbnailBackgroundColor);
                Pen stp = new Pen(SelectedThumbnailBorderColor);
                foreach (Image image in Images)
                {
                    i++;
                    Rectangle bounds = GetBounds(i);
                    Brush brush = (i == selectedIndex) ? stb : tb;
                    e.Graphics.FillRectangle(brush, bounds);
                    e.Graphics.DrawImage(image, bounds);
                    Pen pen = (i == selectedIndex) ? stp : tp;
                    e.Graphics.DrawRectangle(pen, bounds);
                }
                // The brushes and pens created for this paint are released after the loop.
                tb.Dispose();
                tp.Dispose();
                stb.Dispose();
                stp.Dispose();
            }
        }

        #endregion

        #endregion
    }
}
