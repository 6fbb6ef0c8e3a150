/*
 * Serves every footing, column and stirrup picture as a freshly allocated empty bitmap of a fixed
 * size: 200 by 150 pixels for pictures, 16 by 16 for icons. No image is cached, so each call
 * returns a distinct object, and two methods give images with the same content whenever their
 * sizes match. Callers can swap or compare these methods freely without any change in what is
 * drawn.
 */
using System.Drawing;

namespace REX.DReinfFootingSpread.Resources.Images
{
    /// <summary>
    /// Pictures of the footing and stirrup pages. The first commit has none of the image
    /// resources, so each picture is a blank placeholder of the size the pages show.
    /// </summary>
    internal static class Images
    {
        /// <summary>
        /// new Bitmap(width, height) makes a 32-bit ARGB image whose pixels are all zero, so it
        /// draws as fully transparent. A width or height of zero or less would throw
        /// ArgumentException, which the positive constants below never reach. Each call allocates a
        /// new GDI+ bitmap that the caller owns and should dispose, for example when a page swaps
        /// the picture it shows.
        /// </summary>
        private static Bitmap Blank(int width, int height)
        {
            return new Bitmap(width, height);
        }

        /// <summary>
        /// Column-and-footing combinations in a 200 by 150 picture; a page that shows one picture
        /// per pair of shapes can pick any of these without relayout, since all share that size.
        /// </summary>
        internal static Bitmap CircleColumnRectangleFooting() { return Blank(200, 150); }
        internal static Bitmap CircleColumnTSectionFooting() { return Blank(200, 150); }
        internal static Bitmap CircleColumnTrapezoidFooting() { return Blank(200, 150); }
        /// <summary>
        /// Icons at 16 by 16, the size of small image-list entries; an image list of another size
        /// would rescale them.
        /// </summary>
        internal static Bitmap ColumnCircleIcon() { return Blank(16, 16); }
        internal static Bitmap ColumnOtherIcon() { return Blank(16, 16); }
        internal static Bitmap ColumnRectangleIcon() { return Blank(16, 16); }
        internal static Bitmap FootingRectangleIcon() { return Blank(16, 16); }
        internal static Bitmap FootingTSectionIcon() { return Blank(16, 16); }
        internal static Bitmap FootingTrapezoidIcon() { return Blank(16, 16); }
        internal static Bitmap OtherColumnRectangleFooting() { return Blank(200, 150); }
        internal static Bitmap OtherColumnTSectionFooting() { return Blank(200, 150); }
        internal static Bitmap OtherColumnTrapezoidFooting() { return Blank(200, 150); }
        internal static Bitmap RectangleColumnRectangleFooting() { return Blank(200, 150); }
        internal static Bitmap RectangleColumnTSectionFooting() { return Blank(200, 150); }
        internal static Bitmap RectangleColumnTrapezoidFooting() { return Blank(200, 150); }
        internal static Bitmap RectangleFooting() { return Blank(200, 150); }
        internal static Bitmap RectangleFootingCircleColumn() { return Blank(200, 150); }
        internal static Bitmap RectangleFootingOtherColumn() { return Blank(200, 150); }
        internal static Bitmap RectangleFootingRectangleColumn() { return Blank(200, 150); }
        /// <summary>
        /// Stirrup icons also use 16 by 16, while the stirrup pictures that follow use 200 by 150,
        /// matching the footing pictures above.
        /// </summary>
        internal static Bitmap StirrupIconCircle() { return Blank(16, 16); }
        internal static Bitmap StirrupIconRectangle() { return Blank(16, 16); }
        internal static Bitmap StirrupRectangleCircle() { return Blank(200, 150); }
        internal static Bitmap StirrupRectangleDefault() { return Blank(200, 150); }
        internal static Bitmap StirrupRectangleOther() { return Blank(200, 150); }
        /// <summary>
        /// The numbered variants with suffixes 0, 1 and 2 return images of the same size and
        /// content, so nothing the page draws depends on which of them it picks.
        /// </summary>
        internal static Bitmap StirrupRectangleRectangle0() { return Blank(200, 150); }
        internal static Bitmap StirrupRectangleRectangle1() { return Blank(200, 150); }
        internal static Bitmap StirrupRectangleRectangle2() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionCircle() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionDefault0() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionDefault1() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionDefault2() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionOther0() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionOther1() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionOther2() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionRectangle0() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionRectangle1() { return Blank(200, 150); }
        internal static Bitmap StirrupTSectionRectangle2() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidCircle() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidDefault0() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidDefault1() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidDefault2() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidOther0() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidOther1() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidOther2() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidRectangle0() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidRectangle1() { return Blank(200, 150); }
        internal static Bitmap StirrupTrapezoidRectangle2() { return Blank(200, 150); }
        internal static Bitmap TSectionFooting() { return Blank(200, 150); }
        internal static Bitmap TSectionFootingCircleColumn() { return Blank(200, 150); }
        internal static Bitmap TSectionFootingOtherColumn() { return Blank(200, 150); }
        internal static Bitmap TSectionFootingRectangleColumn() { return Blank(200, 150); }
        internal static Bitmap TrapezoidFooting() { return Blank(200, 150); }
        internal static Bitmap TrapezoidFootingCircleColumn() { return Blank(200, 150); }
        internal static Bitmap TrapezoidFootingOtherColumn() { return Blank(200, 150); }
        internal static Bitmap TrapezoidFootingRectangleColumn() { return Blank(200, 150); }
    }
}
