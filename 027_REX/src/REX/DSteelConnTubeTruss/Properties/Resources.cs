// Stands in for the strongly typed image accessor that the first commit lacks (the .resx and its
// bitmaps are not in the project). Each accessor looks its image up by its own name and, while the
// image is absent, returns a blank placeholder.
namespace REX.DSteelConnTubeTruss.Properties
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// Every member is static and every image accessor goes through GetBitmap, so a missing image
    /// never throws out of an accessor; the internal constructor creates nothing.
    /// </summary>
    internal class Resources
    {
        /// <summary>
        /// This field is filled on the first read of ResourceManager and reused afterwards. The
        /// check takes no lock, so two threads reading it at the same first moment may each create
        /// a manager, and the later assignment is the one kept.
        /// </summary>
        private static ResourceManager resourceMan;

        /// <summary>
        /// This stays null until Culture is set; a null culture makes ResourceManager.GetObject use
        /// the calling thread's current UI culture.
        /// </summary>
        private static CultureInfo resourceCulture;

        internal Resources()
        {
        }

        /// <summary>
        /// Advanced hides the member from default IntelliSense lists without changing who can call
        /// it.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    // The base name must equal the embedded .resources name in this assembly.
                    // Creating the manager succeeds even when nothing is embedded; the failure
                    // shows only on the first lookup, as the MissingManifestResourceException that
                    // GetBitmap catches.
                    resourceMan = new ResourceManager("REX.DSteelConnTubeTruss.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// Setting this changes the culture of every later lookup through GetBitmap.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        /// <summary>
        /// The named bitmap, or a blank 32 x 32 placeholder while the assembly carries no such image.
        /// </summary>
        private static Bitmap GetBitmap(string name)
        {
            // The value stays null if the lookup throws or finds nothing, and null selects the
            // placeholder below.
            Bitmap bitmap = null;
            try
            {
                // GetObject returns null for an unknown key, and the as cast also turns a resource
                // of another type into null. Keys match case-sensitively, since IgnoreCase is left
                // false.
                bitmap = ResourceManager.GetObject(name, resourceCulture) as Bitmap;
            }
            catch (MissingManifestResourceException)
            {
            }
            // The placeholder is a new bitmap on each call, so two calls for a missing image give
            // two separate objects, and a caller may dispose its own without touching another's.
            return bitmap ?? new Bitmap(32, 32);
        }

        /// <summary>
        /// Worked case: with no resources embedded, AxisChordBitmap() creates the manager,
        /// GetObject throws MissingManifestResourceException, the catch leaves bitmap null, and the
        /// caller receives a blank 32 x 32 bitmap.
        /// </summary>
        internal static Bitmap AxisChordBitmap()
        {
            return GetBitmap("AxisChordBitmap");
        }

        internal static Bitmap AxisDiagLeftBitmap()
        {
            return GetBitmap("AxisDiagLeftBitmap");
        }

        internal static Bitmap AxisDiagRightBitmap()
        {
            return GetBitmap("AxisDiagRightBitmap");
        }

        /// <summary>
        /// The caller owns the returned image; GetBitmap keeps it only in a local variable, so this
        /// class holds no reference to it after return.
        /// </summary>
        internal static Bitmap AxisPostBitmap()
        {
            return GetBitmap("AxisPostBitmap");
        }

        internal static Bitmap AxisTypeXChordBitmap()
        {
            return GetBitmap("AxisTypeXChordBitmap");
        }

        /// <summary>
        /// The key string is the only link to the image. Renaming the method keeps the lookup,
        /// while a typo in the string silently yields the blank placeholder instead of an error.
        /// </summary>
        internal static Bitmap ComboTubeTypeKBitmap()
        {
            return GetBitmap("ComboTubeTypeKBitmap");
        }

        internal static Bitmap ComboTubeTypeKTBitmap()
        {
            return GetBitmap("ComboTubeTypeKTBitmap");
        }

        internal static Bitmap ComboTubeTypeNBitmap()
        {
            return GetBitmap("ComboTubeTypeNBitmap");
        }

        internal static Bitmap ComboTubeTypeTBitmap()
        {
            return GetBitmap("ComboTubeTypeTBitmap");
        }

        internal static Bitmap ComboTubeTypeXBitmap()
        {
            return GetBitmap("ComboTubeTypeXBitmap");
        }

        internal static Bitmap ComboTubeTypeYBitmap()
        {
            return GetBitmap("ComboTubeTypeYBitmap");
        }

        /// <summary>
        /// As in every accessor here, the key string equals the method name; keeping the two equal
        /// lets a search for either one find both.
        /// </summary>
        internal static Bitmap DiagonalChordProfIBitmap()
        {
            return GetBitmap("DiagonalChordProfIBitmap");
        }

        internal static Bitmap DiagonalChordProfOBitmap()
        {
            return GetBitmap("DiagonalChordProfOBitmap");
        }

        internal static Bitmap DiagonalChordProfRBitmap()
        {
            return GetBitmap("DiagonalChordProfRBitmap");
        }

        internal static Bitmap DiagonalDiagLeftAlphaBitmap()
        {
            return GetBitmap("DiagonalDiagLeftAlphaBitmap");
        }

        internal static Bitmap DiagonalDiagLeftLowerProfOBitmap()
        {
            return GetBitmap("DiagonalDiagLeftLowerProfOBitmap");
        }

        /// <summary>
        /// This key and the one above differ only in Move. They are separate entries looked up
        /// independently, so one can be found while the other falls back to the placeholder.
        /// </summary>
        internal static Bitmap DiagonalDiagLeftLowerProfOMoveBitmap()
        {
            return GetBitmap("DiagonalDiagLeftLowerProfOMoveBitmap");
        }

        internal static Bitmap DiagonalDiagLeftLowerProfRBitmap()
        {
            return GetBitmap("DiagonalDiagLeftLowerProfRBitmap");
        }

        internal static Bitmap DiagonalDiagLeftLowerProfRMoveBitmap()
        {
            return GetBitmap("DiagonalDiagLeftLowerProfRMoveBitmap");
        }

        internal static Bitmap DiagonalDiagLeftProfOBitmap()
        {
            return GetBitmap("DiagonalDiagLeftProfOBitmap");
        }

        internal static Bitmap DiagonalDiagLeftProfOMoveBitmap()
        {
            return GetBitmap("DiagonalDiagLeftProfOMoveBitmap");
        }

        internal static Bitmap DiagonalDiagLeftProfRBitmap()
        {
            return GetBitmap("DiagonalDiagLeftProfRBitmap");
        }

        internal static Bitmap DiagonalDiagLeftProfRMoveBitmap()
        {
            return GetBitmap("DiagonalDiagLeftProfRMoveBitmap");
        }

        internal static Bitmap DiagonalDiagRightAlphaBitmap()
        {
            return GetBitmap("DiagonalDiagRightAlphaBitmap");
        }

        internal static Bitmap DiagonalDiagRightProfOBitmap()
        {
            return GetBitmap("DiagonalDiagRightProfOBitmap");
        }

        internal static Bitmap DiagonalDiagRightProfOMoveBitmap()
        {
            return GetBitmap("DiagonalDiagRightProfOMoveBitmap");
        }

        /// <summary>
        /// Keys that differ by one letter, such as ProfO and ProfR, are distinct. A wrong letter
        /// does not fail: it gives the placeholder, or the wrong image if the mistaken key happens
        /// to exist.
        /// </summary>
        internal static Bitmap DiagonalDiagRightProfRBitmap()
        {
            return GetBitmap("DiagonalDiagRightProfRBitmap");
        }

        internal static Bitmap DiagonalDiagRightProfRMoveBitmap()
        {
            return GetBitmap("DiagonalDiagRightProfRMoveBitmap");
        }

        internal static Bitmap DiagonalDiagRightUpperProfOBitmap()
        {
            return GetBitmap("DiagonalDiagRightUpperProfOBitmap");
        }

        internal static Bitmap DiagonalDiagRightUpperProfOMoveBitmap()
        {
            return GetBitmap("DiagonalDiagRightUpperProfOMoveBitmap");
        }

        internal static Bitmap DiagonalDiagRightUpperProfRBitmap()
        {
            return GetBitmap("DiagonalDiagRightUpperProfRBitmap");
        }

        internal static Bitmap DiagonalDiagRightUpperProfRMoveBitmap()
        {
            return GetBitmap("DiagonalDiagRightUpperProfRMoveBitmap");
        }

        /// <summary>
        /// Each call repeats the full lookup, and this class caches nothing, so code that asks for
        /// an image on every repaint pays for the lookup each time.
        /// </summary>
        internal static Bitmap DiagonalDimensionDiagLeftBitmap()
        {
            return GetBitmap("DiagonalDimensionDiagLeftBitmap");
        }

        internal static Bitmap DiagonalDimensionDiagRightBitmap()
        {
            return GetBitmap("DiagonalDimensionDiagRightBitmap");
        }

        internal static Bitmap DiagonalDimensionTypeKBitmap()
        {
            return GetBitmap("DiagonalDimensionTypeKBitmap");
        }

        internal static Bitmap DiagonalPostProfOBitmap()
        {
            return GetBitmap("DiagonalPostProfOBitmap");
        }

        internal static Bitmap DiagonalPostProfOMoveBitmap()
        {
            return GetBitmap("DiagonalPostProfOMoveBitmap");
        }

        internal static Bitmap DiagonalPostProfRBitmap()
        {
            return GetBitmap("DiagonalPostProfRBitmap");
        }

        internal static Bitmap DiagonalPostProfRMoveBitmap()
        {
            return GetBitmap("DiagonalPostProfRMoveBitmap");
        }

        /// <summary>
        /// These keys repeat the ProfI, ProfO and ProfR trio used by the DiagonalChord keys above,
        /// and each is a separate lookup.
        /// </summary>
        internal static Bitmap DiagonalTypeXChordProfIBitmap()
        {
            return GetBitmap("DiagonalTypeXChordProfIBitmap");
        }

        internal static Bitmap DiagonalTypeXChordProfOBitmap()
        {
            return GetBitmap("DiagonalTypeXChordProfOBitmap");
        }

        internal static Bitmap DiagonalTypeXChordProfRBitmap()
        {
            return GetBitmap("DiagonalTypeXChordProfRBitmap");
        }

        internal static Bitmap DiagonalWeldsDiagLeftBitmap()
        {
            return GetBitmap("DiagonalWeldsDiagLeftBitmap");
        }

        internal static Bitmap DiagonalWeldsDiagLeftLowerBitmap()
        {
            return GetBitmap("DiagonalWeldsDiagLeftLowerBitmap");
        }

        internal static Bitmap DiagonalWeldsDiagRightBitmap()
        {
            return GetBitmap("DiagonalWeldsDiagRightBitmap");
        }

        internal static Bitmap DiagonalWeldsDiagRightUpperBitmap()
        {
            return GetBitmap("DiagonalWeldsDiagRightUpperBitmap");
        }

        internal static Bitmap DiagonalWeldsPostBitmap()
        {
            return GetBitmap("DiagonalWeldsPostBitmap");
        }

        /// <summary>
        /// The Geom accessors mirror many of the Diagonal keys under a different prefix. They are
        /// distinct resources, so replacing an image under one prefix leaves the other unchanged.
        /// </summary>
        internal static Bitmap GeomBracketHChordProfIBitmap()
        {
            return GetBitmap("GeomBracketHChordProfIBitmap");
        }

        internal static Bitmap GeomBracketHChordProfRBitmap()
        {
            return GetBitmap("GeomBracketHChordProfRBitmap");
        }

        internal static Bitmap GeomBracketVChordProfIBitmap()
        {
            return GetBitmap("GeomBracketVChordProfIBitmap");
        }

        internal static Bitmap GeomBracketVChordProfRBitmap()
        {
            return GetBitmap("GeomBracketVChordProfRBitmap");
        }

        internal static Bitmap GeomBracketVTypeXChordProfIBitmap()
        {
            return GetBitmap("GeomBracketVTypeXChordProfIBitmap");
        }

        internal static Bitmap GeomBracketVTypeXChordProfRBitmap()
        {
            return GetBitmap("GeomBracketVTypeXChordProfRBitmap");
        }

        internal static Bitmap GeomChordProfIBitmap()
        {
            return GetBitmap("GeomChordProfIBitmap");
        }

        internal static Bitmap GeomChordProfOBitmap()
        {
            return GetBitmap("GeomChordProfOBitmap");
        }

        internal static Bitmap GeomChordProfRBitmap()
        {
            return GetBitmap("GeomChordProfRBitmap");
        }

        internal static Bitmap GeomDiagLeftLowerProfOBitmap()
        {
            return GetBitmap("GeomDiagLeftLowerProfOBitmap");
        }

        internal static Bitmap GeomDiagLeftLowerProfOMoveBitmap()
        {
            return GetBitmap("GeomDiagLeftLowerProfOMoveBitmap");
        }

        internal static Bitmap GeomDiagLeftLowerProfRBitmap()
        {
            return GetBitmap("GeomDiagLeftLowerProfRBitmap");
        }

        internal static Bitmap GeomDiagLeftLowerProfRMoveBitmap()
        {
            return GetBitmap("GeomDiagLeftLowerProfRMoveBitmap");
        }

        internal static Bitmap GeomDiagLeftProfOBitmap()
        {
            return GetBitmap("GeomDiagLeftProfOBitmap");
        }

        internal static Bitmap GeomDiagLeftProfOMoveBitmap()
        {
            return GetBitmap("GeomDiagLeftProfOMoveBitmap");
        }

        internal static Bitmap GeomDiagLeftProfRBitmap()
        {
            return GetBitmap("GeomDiagLeftProfRBitmap");
        }

        internal static Bitmap GeomDiagLeftProfRMoveBitmap()
        {
            return GetBitmap("GeomDiagLeftProfRMoveBitmap");
        }

        /// <summary>
        /// The return type is Bitmap, so callers can use Bitmap-only members directly; an image
        /// stored as another Image subclass, such as a Metafile, fails the cast and gives the
        /// placeholder.
        /// </summary>
        internal static Bitmap GeomDiagRightProfOBitmap()
        {
            return GetBitmap("GeomDiagRightProfOBitmap");
        }

        internal static Bitmap GeomDiagRightProfOMoveBitmap()
        {
            return GetBitmap("GeomDiagRightProfOMoveBitmap");
        }

        internal static Bitmap GeomDiagRightProfRBitmap()
        {
            return GetBitmap("GeomDiagRightProfRBitmap");
        }

        internal static Bitmap GeomDiagRightProfRMoveBitmap()
        {
            return GetBitmap("GeomDiagRightProfRMoveBitmap");
        }

        internal static Bitmap GeomDiagRightUpperProfOBitmap()
        {
            return GetBitmap("GeomDiagRightUpperProfOBitmap");
        }

        internal static Bitmap GeomDiagRightUpperProfOMoveBitmap()
        {
            return GetBitmap("GeomDiagRightUpperProfOMoveBitmap");
        }

        internal static Bitmap GeomDiagRightUpperProfRBitmap()
        {
            return GetBitmap("GeomDiagRightUpperProfRBitmap");
        }

        internal static Bitmap GeomDiagRightUpperProfRMoveBitmap()
        {
            return GetBitmap("GeomDiagRightUpperProfRMoveBitmap");
        }

        /// <summary>
        /// With Culture set to a culture whose satellite resources lack this key, ResourceManager
        /// falls back to the neutral resources before returning null, so the placeholder appears
        /// only when no culture level has the image.
        /// </summary>
        internal static Bitmap GeomOverlayBitmap()
        {
            return GetBitmap("GeomOverlayBitmap");
        }

        internal static Bitmap GeomPostProfOBitmap()
        {
            return GetBitmap("GeomPostProfOBitmap");
        }

        internal static Bitmap GeomPostProfOMoveBitmap()
        {
            return GetBitmap("GeomPostProfOMoveBitmap");
        }

        internal static Bitmap GeomPostProfRBitmap()
        {
            return GetBitmap("GeomPostProfRBitmap");
        }

        /// <summary>
        /// A found image and the placeholder generally differ in size, so a layout that sizes
        /// itself from the bitmap should expect 32 x 32 when the image is missing.
        /// </summary>
        internal static Bitmap GeomPostProfRMoveBitmap()
        {
            return GetBitmap("GeomPostProfRMoveBitmap");
        }

        internal static Bitmap GeomTypeXChordProfIBitmap()
        {
            return GetBitmap("GeomTypeXChordProfIBitmap");
        }

        internal static Bitmap GeomTypeXChordProfOBitmap()
        {
            return GetBitmap("GeomTypeXChordProfOBitmap");
        }

        internal static Bitmap GeomTypeXChordProfRBitmap()
        {
            return GetBitmap("GeomTypeXChordProfRBitmap");
        }
            /// <summary>
            /// The Brackets accessors form their own key family, and their Move keys have no
            /// partner without Move among the accessors, so each of them stands alone.
            /// </summary>
            internal static Bitmap BracketsBracketHChordProfIBitmap()
        {
            return GetBitmap("BracketsBracketHChordProfIBitmap");
        }

        internal static Bitmap BracketsBracketHChordProfRBitmap()
        {
            return GetBitmap("BracketsBracketHChordProfRBitmap");
        }

        internal static Bitmap BracketsBracketVChordProfIBitmap()
        {
            return GetBitmap("BracketsBracketVChordProfIBitmap");
        }

        internal static Bitmap BracketsBracketVChordProfRBitmap()
        {
            return GetBitmap("BracketsBracketVChordProfRBitmap");
        }

        internal static Bitmap BracketsBracketVTypeXChordProfIBitmap()
        {
            return GetBitmap("BracketsBracketVTypeXChordProfIBitmap");
        }

        internal static Bitmap BracketsBracketVTypeXChordProfRBitmap()
        {
            return GetBitmap("BracketsBracketVTypeXChordProfRBitmap");
        }

        internal static Bitmap BracketsDiagLeftLowerProfOMoveBitmap()
        {
            return GetBitmap("BracketsDiagLeftLowerProfOMoveBitmap");
        }

        internal static Bitmap BracketsDiagLeftLowerProfRMoveBitmap()
        {
            return GetBitmap("BracketsDiagLeftLowerProfRMoveBitmap");
        }

        internal static Bitmap BracketsDiagRightUpperProfOMoveBitmap()
        {
            return GetBitmap("BracketsDiagRightUpperProfOMoveBitmap");
        }

        /// <summary>
        /// To add an image, embed it under a new key and add an accessor that passes the same
        /// string to GetBitmap; nothing else needs to change for the lookup.
        /// </summary>
        internal static Bitmap BracketsDiagRightUpperProfRMoveBitmap()
        {
            return GetBitmap("BracketsDiagRightUpperProfRMoveBitmap");
        }
    }
}
