// Stands in for the strongly typed image accessor that the first commit lacks (no .resx, no bitmaps):
// the layout's logo is looked up by name and, while the image is absent, is a blank placeholder.
namespace REX.DInventor2Robot.Properties
{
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

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    resourceMan = new ResourceManager("REX.DInventor2Robot.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// The module's logo for the layout, or a blank 32 x 32 placeholder while the assembly carries none.
        /// </summary>
        internal static Image GetLogo()
        {
            Image image = null;
            try
            {
                image = ResourceManager.GetObject("Logo", resourceCulture) as Image;
            }
            catch (MissingManifestResourceException)
            {
            }
            return image ?? new Bitmap(32, 32);
        }
    }
}
