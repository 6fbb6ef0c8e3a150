namespace ImageComboControls
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using REX.Common.Engine.Controls;

    /// <summary>
    /// Represents a <see cref="ComboBox"/> control that supports images.
    /// </summary>
    class ImageComboBox : ComboBox
    {
        // -- Constructors
        // ------------------------------------------------------

        /// <summary>
        /// Initializes a new instance of the <see cref="ImageComboBox"/> class.
        /// </summary>
        public ImageComboBox()
            : base()
        {
            // OwnerDrawFixed makes the control call OnDrawItem for every item, and each item row
            // has the same height.
            this.DrawMode = DrawMode.OwnerDrawFixed;
        }

        // -- Fields
        // --------------------------------------------------------

        private ImageList imageList = new ImageList();

        // -- Properties
        // ----------------------------------------------------

        /// <summary>
        /// Gets the image list.
        /// </summary>
        /// <returns>The image list to draw an image.</returns>
        public ImageList GetImageList()
        {
            return imageList;
        }

        /// <summary>
        /// Sets the image list.
        /// </summary>
        /// <param name="list">The image list to draw an image.</param>
        public void SetImageList(ImageList list)
        {
            imageList = list;
        }

        // -- Methods
        // ------------------------------------------------------

        /// <summary>
        /// Draws the item text or its image.
        /// </summary>
        /// <param name="e">The drawing data.</param>
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            // A negative index is drawn as the control's own Text.
            if (e.Index < 0)
            {
                // Text is shifted right by the image width, so text lines up with the text of
                // items drawn next to an image column.
                e.Graphics.DrawString(this.Text, e.Font, new SolidBrush(e.ForeColor),
                    (float)(e.Bounds.Left + imageList.ImageSize.Width), (float)(e.Bounds.Top));
            }
            else
            {
                // The type must match exactly, so subclasses of ImageComboItem fall through to the
                // ToString branch.
                if (this.Items[e.Index].GetType() == typeof(ImageComboItem))
                {
                    ImageComboItem item = (ImageComboItem)this.Items[e.Index];
                    // Transparent means the item has no colour of its own, so the default colour
                    // for the draw state is used.
                    Color color = (item.ForeColor != Color.Transparent) ? item.ForeColor : e.ForeColor;
                    // Marked items are drawn in bold.
                    Font font = (item.Mark) ? new Font(e.Font, FontStyle.Bold) : e.Font;

                    // An item with an image is drawn as the image only. Its text is drawn only
                    // when ImageIndex is -1.
                    if (item.ImageIndex != -1)
                    {
                        this.GetImageList().Draw(e.Graphics, e.Bounds.Left, e.Bounds.Top, item.ImageIndex);
                    }
                    else
                    {
                        e.Graphics.DrawString(item.Text, font, new SolidBrush(color), (float)(e.Bounds.Left + imageList.ImageSize.Width), (float)
                            (e.Bounds.Top));
                    }
                }
                else
                {
                    e.Graphics.DrawString(this.Items[e.Index].ToString(), e.Font,
                        new SolidBrush(e.ForeColor), (float)(e.Bounds.Left + imageList.ImageSize.Width), (float)e.Bounds.Top);
                }
            }
            // The focus rectangle is drawn last so it sits on top of the item content.
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }
}
