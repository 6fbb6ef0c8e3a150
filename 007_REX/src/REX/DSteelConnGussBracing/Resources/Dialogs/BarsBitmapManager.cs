/*
 * Builds the preview picture of the diagonal bars of a gusset-plate connection. The constructor
 * stores six arrays of image resource names, four optional overlay bitmaps and the connection data
 * taken from the extension. ManageBitmaps reads which of the four diagonals exist and how the
 * gusset cross cuts the profiles, and picks an image name for each diagonal through GetImageName.
 * It then layers each chosen resource image, followed by its matching overlay, onto one
 * transparent bitmap the size of the picture box, which sits over a plate background. GetImageName
 * turns a bar's section shape, position and fix type into a fixed index in the array it is given.
 */
using System.Windows.Forms;
using System.Drawing;

using REX.Common;

namespace REX.DSteelConnGussBracing.Resources.Dialogs
{
    public class BarsBitmapManager
    {
        DiagSections diagSections;

        /// <summary>
        /// Each of these arrays is indexed directly by GetImageName with indexes 0 to 29, so an
        /// array with fewer than 30 entries can throw IndexOutOfRangeException for some bar
        /// settings.
        /// </summary>
        string[] leftUpperImages;
        string[] leftLowerImages;
        /// <summary>
        /// cont13Images replaces leftUpperImages for the upper-left diagonal only when the cut is
        /// UperLeft_LowerRight, and cont24Images replaces rightUpperImages for the upper-right
        /// diagonal only when the cut is LowerLeft_UperRight.
        /// </summary>
        string[] cont13Images;
        string[] rightUpperImages;
        string[] rightLowerImages;
        string[] cont24Images;

        DSteelConnGuss.Data dataIO;

        /// <summary>
        /// Overlays are numbered like image1 to image4 in ManageBitmaps: 1 upper-left, 2
        /// upper-right, 3 lower-right, 4 lower-left. Each overlay is drawn only when its diagonal's
        /// image was chosen, and a null overlay is skipped.
        /// </summary>
        Bitmap barBitmap1;
        Bitmap barBitmap2;
        Bitmap barBitmap3;
        Bitmap barBitmap4;

        /// <summary>
        /// The arrays are passed by ref, but only the array references are copied into fields, so
        /// assigning a new array to the caller's variable later has no effect here.
        /// </summary>
        public BarsBitmapManager(REXExtension Ext,
                                   ref string[] leftUpper_images,
                                   ref string[] leftLower_images,
                                   ref string[] cont13_images,
                                   ref string[] rightUpper_images,
                                   ref string[] rightLower_images,
                                   ref string[] cont24_images, 
                                   DiagSections diagSections,
                                   Bitmap bmpBar1,
                                   Bitmap bmpBar2,
                                   Bitmap bmpBar3,
                                   Bitmap bmpBar4
            )
        {
            leftUpperImages = leftUpper_images;
            leftLowerImages = leftLower_images;
            rightUpperImages = rightUpper_images;
            rightLowerImages = rightLower_images;
            cont13Images = cont13_images;
            cont24Images = cont24_images;
            this.diagSections = diagSections;

            // Ext must be a SteelConnBracing.BracingExtension, otherwise the as cast yields null
            // and this call throws NullReferenceException.
            dataIO = (Ext as SteelConnBracing.BracingExtension).GetConnectionData();

            barBitmap1 = bmpBar1;
            barBitmap2 = bmpBar2;
            barBitmap3 = bmpBar3;
            barBitmap4 = bmpBar4;
        }

        //==========================
        /// <summary>
        /// Composes the picture of the existing diagonals on the plate background.
        /// </summary>
        /// <param name="pictureBox">Target picture box.</param>
        /// <param name="isUseCM66">Use the CM66 drawings for welded bars.</param>
        public void ManageBitmaps(PictureBox pictureBox, bool isUseCM66)
        {
            var diag_UpperLeft = dataIO.diagonalUpperLeft;
            var diag_LowerLeft = dataIO.diagonalLowerLeft;
            var diag_UpperRight = dataIO.diagonalUpperRight;
            var diag_LowerRight = dataIO.diagonalLowerRight;

            string image1 = null;
            string image2 = null;
            string image3 = null;
            string image4 = null;

            // With allCutted each diagonal uses the array for its own corner. With the other two
            // cuts one corner uses a cont array and the opposite corner is not drawn at all. Any
            // other cut value leaves all four names null, so only the plate background shows.
            switch (dataIO.gussetCross.profileCut)
            {
                case DSteelConnGuss.Data.GussCrossProfCutParams.allCutted:                    
                    if (diag_UpperLeft.exist)
                    {
                        image1 = GetImageName(diag_UpperLeft, leftUpperImages, isUseCM66);
                    }
                    if (diag_UpperRight.exist)
                    {
                        image2 = GetImageName(diag_UpperRight, rightUpperImages, isUseCM66);
                    }
                    if (diag_LowerLeft.exist)
                    {
                        // Lower-left fills image4 and lower-right fills image3, keeping the
                        // clockwise numbering that the overlays share.
                        image4 = GetImageName(diag_LowerLeft, leftLowerImages, isUseCM66);
                    }
                    if (diag_LowerRight.exist)
                    {
                        image3 = GetImageName(diag_LowerRight, rightLowerImages, isUseCM66);
                    }
                    break;
                // Here the lower-right diagonal is never drawn, so image3 stays null even when
                // that diagonal exists.
                case DSteelConnGuss.Data.GussCrossProfCutParams.UperLeft_LowerRight:
                    if (diag_UpperLeft.exist)
                    {
                        image1 = GetImageName(diag_UpperLeft, cont13Images, isUseCM66);
                    }
                    if (diag_UpperRight.exist)
                    {
                        image2 = GetImageName(diag_UpperRight, rightUpperImages, isUseCM66);
                    }
                    if (diag_LowerLeft.exist)
                    {
                        image4 = GetImageName(diag_LowerLeft, leftLowerImages, isUseCM66);
                    }                    
                    break;
                // Here the lower-left diagonal is never drawn, so image4 stays null even when that
                // diagonal exists.
                case DSteelConnGuss.Data.GussCrossProfCutParams.LowerLeft_UperRight:
                    if (diag_UpperLeft.exist)
                    {
                        image1 = GetImageName(diag_UpperLeft, leftUpperImages, isUseCM66);
                    }
                    if (diag_UpperRight.exist)
                    {
                        image2 = GetImageName(diag_UpperRight, cont24Images, isUseCM66);
                    }
                    if (diag_LowerRight.exist)
                    {
                        image3 = GetImageName(diag_LowerRight, rightLowerImages, isUseCM66);
                    }                    
                    break;
            }

            // The plate picture is set as BackgroundImage, and the composed layers go into Image,
            // so the background shows through every pixel the layers leave transparent.
            pictureBox.BackgroundImage =
                Properties.Resources.BmpPlateBackround()
                ;

            // A new Bitmap of this size is 32-bit ARGB and starts fully transparent. A picture box
            // with zero width or height makes this constructor throw ArgumentException.
            var all = new Bitmap(pictureBox.Width, pictureBox.Height);
            var grph = Graphics.FromImage(all);

            if (image1 != null)
            {
                // GetObject returns null for a name that is not in the resources, and DrawImage
                // then throws ArgumentNullException, so every name GetImageName can pick must be a
                // bitmap resource. Layers are drawn in order 1 to 4 at the origin, so later ones
                // cover earlier ones where they overlap.
                grph.DrawImage(Properties.Resources.Manager.GetObject(image1) as Bitmap, 0, 0);
                if (barBitmap1 != null)
                    grph.DrawImage(barBitmap1, 0, 0);
            }
            if (image2 != null)
            {
                grph.DrawImage(Properties.Resources.Manager.GetObject(image2) as Bitmap, 0, 0);
                if (barBitmap2 != null)
                    grph.DrawImage(barBitmap2, 0, 0);
            }
            if (image3 != null)
            {
                grph.DrawImage(Properties.Resources.Manager.GetObject(image3) as Bitmap, 0, 0);
                if (barBitmap3 != null)
                    grph.DrawImage(barBitmap3, 0, 0);
            }
            if (image4 != null)
            {
                grph.DrawImage(Properties.Resources.Manager.GetObject(image4) as Bitmap, 0, 0);
                if (barBitmap4 != null)
                    grph.DrawImage(barBitmap4, 0, 0);
            }

            // Each call builds a new bitmap and replaces the previous Image, so ManageBitmaps can
            // be called again after the connection data changes.
            pictureBox.Image = all;
        }

        /// <summary>
        /// Selects the image name for a diagonal bar.
        /// </summary>
        /// <param name="barParams">Diagonal bar parameters.</param>
        /// <param name="array">Image names for this diagonal.</param>
        /// <param name="isUseCM66">Use the CM66 drawings for welded bars.</param>
        /// <returns>Image resource name or null.</returns>
        string GetImageName(DSteelConnGuss.Data.BarParams barParams, string[] array, bool isUseCM66)
        {
            // The result stays null when the bar does not exist, its position matches no case, or
            // its fix type is neither bolted nor welded, and the caller then skips that layer.
            string image = null;
            bool isDuplicateProfile = false;
            bool atLeast2ChannelBars = false;

            if (barParams.exist)
            {
                int shapeType = barParams.bar.section.shapeType;

                // The two flags never both become true: codes 6, 8, 9, 1108 and 1109 set only
                // atLeast2ChannelBars, codes 39, 40, 1102 and 1202 set only isDuplicateProfile,
                // and any other code sets neither.
                switch (shapeType)
                {
                    case 6:
                    case 8:
                    case 9:
                    case 1108:
                    case 1109:
                        atLeast2ChannelBars = true;
                        break;
                    case 39:
                    case 40:
                    case 1102:
                    case 1202:
                        isDuplicateProfile = true;
                        break;
                    default:
                        break;
                }

                // The array layout works like this: welded plain drawings sit at 0 to 9, bolted at
                // 10 to 19, and welded CM66 at 20 to 29, each CM66 entry being the plain index
                // plus 20. Positions take pairs in order: arm or isosceles, rotated arm, web,
                // flange, rotated flange. Within a pair, the odd index is used when the flag is
                // set. For example, a welded web bar with shape 39 gives array[25] with isUseCM66
                // true and array[5] with it false.
                switch (barParams.bar.diagPosition)
                {
                    // The three arm positions share one set of images, and only
                    // atLeast2ChannelBars picks between them, so isDuplicateProfile has no effect
                    // here.
                    case DSteelConnGuss.Data.DiagPosition.long_arm:
                    case DSteelConnGuss.Data.DiagPosition.short_arm:
                    case DSteelConnGuss.Data.DiagPosition.isosceles:
                        switch (barParams.fixType)
                        {
                            // isUseCM66 is read only in the welded branches, so bolted bars get
                            // the same image whatever its value.
                            case DSteelConnGuss.Data.FixTypeParams.bolted:
                                if (atLeast2ChannelBars)
                                    image = array[11];
                                else
                                    image = array[10];
                                break;
                            case DSteelConnGuss.Data.FixTypeParams.welded:
                                if (atLeast2ChannelBars)
                                    image =
                                    (isUseCM66)
                                    ? array[21]
                                    : array[1];
                                else
                                    image =
                                    (isUseCM66)
                                    ? array[20]
                                    : array[0];
                                break;
                        }
                        break;
                    // The rotated arm positions mirror the branch above with indexes shifted by
                    // two: 12/13 bolted, 2/3 welded and 22/23 CM66.
                    case DSteelConnGuss.Data.DiagPosition.long_arm_rot:
                    case DSteelConnGuss.Data.DiagPosition.short_arm_rot:
                    case DSteelConnGuss.Data.DiagPosition.isosceles_rot:
                        switch (barParams.fixType)
                        {
                            case DSteelConnGuss.Data.FixTypeParams.bolted:
                                if (atLeast2ChannelBars)
                                    image = array[13];
                                else
                                    image = array[12];
                                break;
                            case DSteelConnGuss.Data.FixTypeParams.welded:
                                if (atLeast2ChannelBars)
                                    image =
                                    (isUseCM66)
                                    ? array[23]
                                    : array[3];
                                else
                                    image =
                                    (isUseCM66)
                                    ? array[22]
                                    : array[2];
                                break;
                        }
                        break;
                    // The web and both flange positions choose by isDuplicateProfile and ignore
                    // atLeast2ChannelBars, so a shape such as 6 gets the base image here.
                    case DSteelConnGuss.Data.DiagPosition.web:
                        switch (barParams.fixType)
                        {
                            case DSteelConnGuss.Data.FixTypeParams.bolted:
                                if (isDuplicateProfile)
                                    image = array[15];
                                else
                                    image = array[14];
                                break;
                            case DSteelConnGuss.Data.FixTypeParams.welded:
                                if (isDuplicateProfile)
                                    image =
                                    (isUseCM66)
                                    ? array[25]
                                    : array[5];
                                else
                                    image =
                                    (isUseCM66)
                                    ? array[24]
                                    : array[4];
                                break;
                        }
                        break;
                    case DSteelConnGuss.Data.DiagPosition.flange:
                        switch (barParams.fixType)
                        {
                            case DSteelConnGuss.Data.FixTypeParams.bolted:
                                if (isDuplicateProfile)
                                    image = array[17];
                                else
                                    image = array[16];
                                break;
                            case DSteelConnGuss.Data.FixTypeParams.welded:
                                if (isDuplicateProfile)
                                    image =
                                    (isUseCM66)
                                    ? array[27]
                                    : array[7];
                                else
                                    image =
                                    (isUseCM66)
                                    ? array[26]
                                    : array[6];
                                break;
                        }
                        break;
                    // The rotated flange takes the last pair in each block: 18/19 bolted, 8/9
                    // welded and 28/29 CM66.
                    case DSteelConnGuss.Data.DiagPosition.flange_rot:
                        switch (barParams.fixType)
                        {
                            case DSteelConnGuss.Data.FixTypeParams.bolted:
                                if (isDuplicateProfile)
                                    image = array[19];
                                else
                                    image = array[18];
                                break;
                            case DSteelConnGuss.Data.FixTypeParams.welded:
                                if (isDuplicateProfile)
                                    image =
                                    (isUseCM66)
                                    ? array[29]
                                    : array[9];
                                else
                                    image =
                                    (isUseCM66)
                                    ? array[28]
                                    : array[8];
                                break;
                        }
                        break;
                    // Positions not listed above leave image null, so that diagonal is left out of
                    // the composed picture.
                    default:
                        break;
                }
            }

            return image;
        }
    }
}
