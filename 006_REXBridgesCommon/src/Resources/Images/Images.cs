/*
 * Serves the named bitmaps and the icon of the bridge screens from one shared cache. Every
 * property and method asks BlankImages.Get for its own name; the first request makes a blank 32 by
 * 32 bitmap and every later request returns that same instance. Because the instances are shared,
 * drawing on one or disposing it affects every other user of that name. The classes with internal
 * constructors exist only to group their static members.
 */
namespace REX.Bridges.Common.Resources.Images
{
    using System.Collections.Generic;
    using System.Drawing;

    // The image sets of the bridge screens. The first commit lacks their pictures, so each image is a blank
    // placeholder of the usual icon size, one instance per name.

    internal static class BlankImages
    {
        /// <summary>
        /// Keys are compared with the default string comparer, which is case-sensitive, and entries
        /// are never removed, so each bitmap lives as long as the process.
        /// </summary>
        private static readonly Dictionary<string, Bitmap> _Images = new Dictionary<string, Bitmap>();

        public static Bitmap Get(string name)
        {
            // The lock makes the lookup and the add one step, so two threads asking for a new name
            // at the same time get one bitmap, not two.
            lock (_Images)
            {
                Bitmap image;
                // A null name makes TryGetValue throw ArgumentNullException.
                if (!_Images.TryGetValue(name, out image))
                {
                    image = new Bitmap(32, 32);
                    _Images.Add(name, image);
                }
                return image;
            }
        }
    }

    /// <summary>
    /// Has the same name as the category type the dialogs use, but this class lives in the Images
    /// namespace and holds only images.
    /// </summary>
    public class BElementCategory
    {
        internal BElementCategory()
        {
        }

        /// <summary>
        /// The key is the property's name. Different names give different bitmaps, for example
        /// Barrier_Sloped here and BarrierSloped in CustomizableElementImages are two separate
        /// instances.
        /// </summary>
        public static Bitmap Abutment_Type_NoWings
        {
            get { return BlankImages.Get("Abutment_Type_NoWings"); }
        }

        public static Bitmap Abutment_Type_WithWings
        {
            get { return BlankImages.Get("Abutment_Type_WithWings"); }
        }

        public static Bitmap Barrier_Sloped
        {
            get { return BlankImages.Get("Barrier_Sloped"); }
        }

        public static Bitmap Barrier_Unsloped
        {
            get { return BlankImages.Get("Barrier_Unsloped"); }
        }

        public static Bitmap Deck_ConstHeight
        {
            get { return BlankImages.Get("Deck_ConstHeight"); }
        }

        public static Bitmap Deck_Flat
        {
            get { return BlankImages.Get("Deck_Flat"); }
        }

        public static Bitmap Deck_VariableHeight
        {
            get { return BlankImages.Get("Deck_VariableHeight"); }
        }

        public static Bitmap Girder_Concrete
        {
            get { return BlankImages.Get("Girder_Concrete"); }
        }

        public static Bitmap Girder_NonSymmetric
        {
            get { return BlankImages.Get("Girder_NonSymmetric"); }
        }

        public static Bitmap Girder_Steel
        {
            get { return BlankImages.Get("Girder_Steel"); }
        }

        public static Bitmap Girder_Symmetric
        {
            get { return BlankImages.Get("Girder_Symmetric"); }
        }

        public static Bitmap Haunch_Angle
        {
            get { return BlankImages.Get("Haunch_Angle"); }
        }

        public static Bitmap Haunch_AngleAndStraight
        {
            get { return BlankImages.Get("Haunch_AngleAndStraight"); }
        }

        public static Bitmap Haunch_Straight
        {
            get { return BlankImages.Get("Haunch_Straight"); }
        }

        public static Bitmap Roadway_ConstHeight
        {
            get { return BlankImages.Get("Roadway_ConstHeight"); }
        }

        public static Bitmap Roadway_VariableHeight
        {
            get { return BlankImages.Get("Roadway_VariableHeight"); }
        }

        public static Bitmap Slope_Type_NoSlope
        {
            get { return BlankImages.Get("Slope_Type_NoSlope"); }
        }

        public static Bitmap Slope_Type_OneSlope
        {
            get { return BlankImages.Get("Slope_Type_OneSlope"); }
        }

        public static Bitmap Slope_Type_TwoSlopes
        {
            get { return BlankImages.Get("Slope_Type_TwoSlopes"); }
        }
    }

    public class BViewRoad
    {
        internal BViewRoad()
        {
        }

        public static Bitmap North
        {
            get { return BlankImages.Get("North"); }
        }

        /// <summary>
        /// Keys are used exactly as written, so "scale" and a request for "Scale" would give two
        /// different bitmaps.
        /// </summary>
        public static Bitmap scale
        {
            get { return BlankImages.Get("scale"); }
        }

        public static Bitmap show_legend
        {
            get { return BlankImages.Get("show_legend"); }
        }

        public static Bitmap zoom_all
        {
            get { return BlankImages.Get("zoom_all"); }
        }

        public static Bitmap zoom_area
        {
            get { return BlankImages.Get("zoom_area"); }
        }

        public static Bitmap zoom_in
        {
            get { return BlankImages.Get("zoom_in"); }
        }

        public static Bitmap zoom_out
        {
            get { return BlankImages.Get("zoom_out"); }
        }
    }

    public class BCivilRoadDefinitionForm
    {
        /// <summary>
        /// Filled on the first read of Civil3D and reused after that.
        /// </summary>
        private static Icon _Civil3D;

        internal BCivilRoadDefinitionForm()
        {
        }

        public static Icon Civil3D
        {
            get
            {
                if (_Civil3D == null)
                {
                    // GetHicon makes a native icon handle from the bitmap, so keeping the Icon
                    // means this is done once rather than on every read.
                    _Civil3D = Icon.FromHandle(BlankImages.Get("Civil3D").GetHicon());
                }
                return _Civil3D;
            }
        }
    }

    public static class CustomizableElementImages
    {

        /// <summary>
        /// These are methods rather than properties, but they use the same cache, so repeated calls
        /// return the same Image.
        /// </summary>
        public static Image AbutmentTwoSlopesWithWings()
        {
            return BlankImages.Get("AbutmentTwoSlopesWithWings");
        }

        public static Image AbutmentTwoSlopesNoWings()
        {
            return BlankImages.Get("AbutmentTwoSlopesNoWings");
        }

        public static Image AbutmentNoSlopeWithWings()
        {
            return BlankImages.Get("AbutmentNoSlopeWithWings");
        }

        public static Image AbutmentNoSlopeNoWings()
        {
            return BlankImages.Get("AbutmentNoSlopeNoWings");
        }

        public static Image PierNoSlope()
        {
            return BlankImages.Get("PierNoSlope");
        }

        public static Image PierTwoSlopes()
        {
            return BlankImages.Get("PierTwoSlopes");
        }

        public static Image BarrierSloped()
        {
            return BlankImages.Get("BarrierSloped");
        }

        public static Image BarrierNotSloped()
        {
            return BlankImages.Get("BarrierNotSloped");
        }

        public static Image DeckWithHaunches()
        {
            return BlankImages.Get("DeckWithHaunches");
        }
    }
}
