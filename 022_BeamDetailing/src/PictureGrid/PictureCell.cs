using System.Collections.Generic;
using System.Drawing;

namespace PictureGrid
{
    /// <summary>
    /// One clickable region of a MultiPictureBox. The region is the set of pixels of the mask
    /// bitmap whose color equals the cell's color id (an ARGB value); the cell shows the base
    /// picture there, the pressed picture when it is selected, and an even mix of both when the
    /// mouse is over it.
    /// </summary>
    internal class PictureCell
    {
        private Bitmap pressed;
        private Bitmap basePicture;
        private Bitmap mask;
        private bool hovered;
        private bool selected;
        private List<Point> region;

        public int AnchorX;
        public int AnchorY;
        public int GroupId;
        public int ColorId;
        public int Id;

        public PictureCell(Bitmap pressed, Bitmap basePicture, Bitmap mask)
        {
            SetBitmaps(pressed, basePicture, mask);
        }

        public void SetBitmaps(Bitmap pressed, Bitmap basePicture, Bitmap mask)
        {
            this.pressed = pressed;
            this.basePicture = basePicture;
            this.mask = mask;
            region = null;
        }

        public void SetHovered(bool value)
        {
            hovered = value;
        }

        public bool IsHovered()
        {
            return hovered;
        }

        public void SetSelected(bool value)
        {
            selected = value;
        }

        public bool IsSelected()
        {
            return selected;
        }

        /// <summary>
        /// True when the point lies on the cell's region of the mask.
        /// </summary>
        public bool Contains(int x, int y)
        {
            if (mask == null || x < 0 || y < 0 || x >= mask.Width || y >= mask.Height)
                return false;
            return mask.GetPixel(x, y).ToArgb() == ColorId;
        }

        public void Render(Graphics graphics)
        {
            if (graphics == null || basePicture == null || pressed == null)
                return;
            foreach (Point point in GetRegion())
            {
                if (point.X >= basePicture.Width || point.Y >= basePicture.Height || point.X >= pressed.Width || point.Y >= pressed.Height)
                    continue;
                Color color;
                if (selected)
                    color = pressed.GetPixel(point.X, point.Y);
                else if (hovered)
                    color = Mix(basePicture.GetPixel(point.X, point.Y), pressed.GetPixel(point.X, point.Y));
                else
                    color = basePicture.GetPixel(point.X, point.Y);
                using (SolidBrush brush = new SolidBrush(color))
                    graphics.FillRectangle(brush, point.X, point.Y, 1, 1);
            }
        }

        private List<Point> GetRegion()
        {
            if (region != null)
                return region;
            region = new List<Point>();
            if (mask == null)
                return region;
            for (int y = 0; y < mask.Height; y++)
            {
                for (int x = 0; x < mask.Width; x++)
                {
                    if (mask.GetPixel(x, y).ToArgb() == ColorId)
                        region.Add(new Point(x, y));
                }
            }
            return region;
        }

        private static Color Mix(Color a, Color b)
        {
            return Color.FromArgb((a.R + b.R) / 2, (a.G + b.G) / 2, (a.B + b.B) / 2);
        }
    }
}
