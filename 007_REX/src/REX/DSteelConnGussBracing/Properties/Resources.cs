// Stands in for the strongly typed image accessor that the first commit lacks (the .resx and its
// bitmaps are not in the project). Each accessor, and the manager the pages look bitmaps up in by
// name, gives the named image or, while the image is absent, a blank placeholder.
namespace REX.DSteelConnGussBracing.Properties
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Globalization;
    using System.Resources;

    internal class Resources
    {
        private static ResourceManager resourceMan;

        private static CultureInfo resourceCulture;

        internal Resources()
        {
        }

        /// <summary>
        /// The module's image resources; a name the assembly does not carry gives a blank
        /// placeholder bitmap rather than null.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager Manager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    resourceMan = new PlaceholderResourceManager("REX.DSteelConnGussBracing.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        private static Bitmap GetBitmap(string name)
        {
            return (Bitmap)Manager.GetObject(name, resourceCulture);
        }

        internal static Bitmap Bar13Bar1AngleOffset()
        {
            return GetBitmap("Bar13Bar1AngleOffset");
        }

        internal static Bitmap Bar13Bar3AngleOffset()
        {
            return GetBitmap("Bar13Bar3AngleOffset");
        }

        internal static Bitmap Bar24Bar2AngleOffset()
        {
            return GetBitmap("Bar24Bar2AngleOffset");
        }

        internal static Bitmap Bar24Bar4AngleOffset()
        {
            return GetBitmap("Bar24Bar4AngleOffset");
        }

        internal static Bitmap BmpBar1Number()
        {
            return GetBitmap("BmpBar1Number");
        }

        internal static Bitmap BmpBar2Number()
        {
            return GetBitmap("BmpBar2Number");
        }

        internal static Bitmap BmpBar3Number()
        {
            return GetBitmap("BmpBar3Number");
        }

        internal static Bitmap BmpBar4Number()
        {
            return GetBitmap("BmpBar4Number");
        }

        internal static Bitmap BmpGeomBar13Bolted()
        {
            return GetBitmap("BmpGeomBar13Bolted");
        }

        internal static Bitmap BmpGeomBar13Welded()
        {
            return GetBitmap("BmpGeomBar13Welded");
        }

        internal static Bitmap BmpGeomBar1Bolted()
        {
            return GetBitmap("BmpGeomBar1Bolted");
        }

        internal static Bitmap BmpGeomBar1Welded()
        {
            return GetBitmap("BmpGeomBar1Welded");
        }

        internal static Bitmap BmpGeomBar24Bolted()
        {
            return GetBitmap("BmpGeomBar24Bolted");
        }

        internal static Bitmap BmpGeomBar24Welded()
        {
            return GetBitmap("BmpGeomBar24Welded");
        }

        internal static Bitmap BmpGeomBar2Bolted()
        {
            return GetBitmap("BmpGeomBar2Bolted");
        }

        internal static Bitmap BmpGeomBar2Welded()
        {
            return GetBitmap("BmpGeomBar2Welded");
        }

        internal static Bitmap BmpGeomBar3Bolted()
        {
            return GetBitmap("BmpGeomBar3Bolted");
        }

        internal static Bitmap BmpGeomBar3Welded()
        {
            return GetBitmap("BmpGeomBar3Welded");
        }

        internal static Bitmap BmpGeomBar4Bolted()
        {
            return GetBitmap("BmpGeomBar4Bolted");
        }

        internal static Bitmap BmpGeomBar4Welded()
        {
            return GetBitmap("BmpGeomBar4Welded");
        }

        internal static Bitmap BmpGeomPlate()
        {
            return GetBitmap("BmpGeomPlate");
        }

        internal static Bitmap BmpPlateBackround()
        {
            return GetBitmap("BmpPlateBackround");
        }

        /// <summary>
        /// Looks objects up as ResourceManager does and answers a blank 32 x 32 bitmap for a name
        /// that is missing (or when the assembly carries no such resources at all).
        /// </summary>
        private sealed class PlaceholderResourceManager : ResourceManager
        {
            public PlaceholderResourceManager(string baseName, System.Reflection.Assembly assembly)
                : base(baseName, assembly)
            {
            }

            public override object GetObject(string name)
            {
                return GetObject(name, null);
            }

            public override object GetObject(string name, CultureInfo culture)
            {
                object found = null;
                try
                {
                    found = base.GetObject(name, culture);
                }
                catch (MissingManifestResourceException)
                {
                }
                return found ?? new Bitmap(32, 32);
            }
        }
    }
}
