// Stands in for the strongly typed image accessor that the first commit lacks (the .resx and its
// bitmaps are not in the project). Each accessor looks its image up by its own name and, while the
// image is absent, returns a blank placeholder.
namespace REX.DSteelConnColumnB.Properties
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// Every member is static, and every image accessor routes its lookup through GetBitmap.
    /// Changing how images are found, or what comes back when one cannot be found, therefore means
    /// editing only that one method. The class keeps two pieces of shared state: a ResourceManager
    /// that is built once, and an optional culture. Both are read on every lookup.
    /// </summary>
    internal class Resources
    {
        /// <summary>
        /// This field is set on the first read of ResourceManager and then kept for the life of the
        /// process. Every image lookup goes through this one instance, so the resource sets it
        /// loads are shared by all callers.
        /// </summary>
        private static ResourceManager resourceMan;

        /// <summary>
        /// This stays null until something assigns Culture. While it is null,
        /// ResourceManager.GetObject resolves against the current UI culture of the calling thread.
        /// The same key can therefore reach different localized entries on threads with different
        /// UI cultures.
        /// </summary>
        private static CultureInfo resourceCulture;

        /// <summary>
        /// Nothing in the class reads instance state, because every field is static. This
        /// constructor sets nothing and exists only so the type can be built.
        /// </summary>
        internal Resources()
        {
        }

        /// <summary>
        /// The attribute only hides the property from editor completion lists when advanced members
        /// are filtered out. It does not change access, so any code in the assembly can still read
        /// it.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                // A reference comparison is used, so no overloaded equality operator can affect
                // the check. The first read builds the manager, and each later read returns the
                // same instance.
                if (object.ReferenceEquals(resourceMan, null))
                {
                    // The base name must match the manifest name of the embedded resources file:
                    // the namespace and the file name joined by dots. If either one is renamed
                    // without updating this string, no resource set is found. GetObject then
                    // throws MissingManifestResourceException, and GetBitmap turns every image
                    // into a placeholder with no error shown.
                    resourceMan = new ResourceManager("REX.DSteelConnColumnB.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// The setter writes a static field, so a value set here applies to every later lookup in
        /// the process. It is not limited to the caller that set it. GetBitmap reads the field on
        /// each call rather than capturing it once, so a change takes effect on the next accessor
        /// read.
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
            // The local starts as null so that both failure paths below end at the same fallback:
            // a lookup that throws, and a lookup that returns nothing.
            Bitmap bitmap = null;
            try
            {
                // GetObject returns null when the resource set exists but has no entry for this
                // key. The "as" cast also yields null when the entry exists but is not a Bitmap,
                // for example an icon or a string. Both cases fall through to the placeholder
                // rather than failing. Keys are matched with case sensitivity because IgnoreCase
                // is left at its default. Only MissingManifestResourceException is caught; any
                // other exception from the lookup reaches the caller of the accessor.
                bitmap = ResourceManager.GetObject(name, resourceCulture) as Bitmap;
            }
            catch (MissingManifestResourceException)
            {
            }
            // The result is never null. A hit returns the resource object, and a miss returns a
            // newly created 32 x 32 bitmap. Nothing is cached, so each miss builds its own
            // placeholder and no two callers share one; a caller that disposes its placeholder
            // does not affect later reads. For example, reading BmpWedge twice with no BmpWedge
            // entry gives two distinct blank bitmaps.
            return bitmap ?? new Bitmap(32, 32);
        }

        /// <summary>
        /// The first six accessors are properties and are read without parentheses. From
        /// BmpAnchorsFixArrange down, every accessor is a method. The call sites differ in syntax,
        /// but each access does the same fresh lookup.
        /// </summary>
        internal static Bitmap BmpPlatesComplex
        {
            // Each read of this property runs a new lookup. A caller that uses the image more than
            // once can keep the returned reference instead of reading the property again.
            get { return GetBitmap("BmpPlatesComplex"); }
        }

        internal static Bitmap BmpPlatesDownOnly
        {
            get { return GetBitmap("BmpPlatesDownOnly"); }
        }

        /// <summary>
        /// A Base image has its own key, separate from the image with the same name but no suffix.
        /// If the Base entry is absent, this returns a placeholder even when the plain image
        /// exists; nothing falls back from one to the other.
        /// </summary>
        internal static Bitmap BmpPlatesDownOnlyBase
        {
            get { return GetBitmap("BmpPlatesDownOnlyBase"); }
        }

        internal static Bitmap BmpPlatesWithSimpleStiffs
        {
            get { return GetBitmap("BmpPlatesWithSimpleStiffs"); }
        }

        internal static Bitmap BmpPlatesWithSimpleStiffsBase
        {
            get { return GetBitmap("BmpPlatesWithSimpleStiffsBase"); }
        }

        /// <summary>
        /// BmpPlatesComplex and this image have no Base counterpart among these accessors, unlike
        /// the DownOnly and WithSimpleStiffs images.
        /// </summary>
        internal static Bitmap BmpPlatesWithTrapezoidStiffs
        {
            get { return GetBitmap("BmpPlatesWithTrapezoidStiffs"); }
        }

        /// <summary>
        /// Each method from here down passes a string literal that repeats its own name. The
        /// literal, not the method name, is the resource key. Renaming a method leaves its lookup
        /// unchanged, but editing only the literal makes that accessor return placeholders until an
        /// entry with the new key exists.
        /// </summary>
        internal static Bitmap BmpAnchorsFixArrange()
        {
            return GetBitmap("BmpAnchorsFixArrange");
        }

        /// <summary>
        /// The Cm66 image is looked up under its own key. Nothing here falls back from it to the
        /// image without the suffix, so each Cm66 variant needs its own resource entry.
        /// </summary>
        internal static Bitmap BmpAnchorsFixArrangeCm66()
        {
            return GetBitmap("BmpAnchorsFixArrangeCm66");
        }

        /// <summary>
        /// The FixO, FixR and plain Fix anchor images follow parallel naming, such as Arrange,
        /// Simple, Simple2 and Without. Each name is an independent key, and the accessors enforce
        /// no pairing among the groups.
        /// </summary>
        internal static Bitmap BmpAnchorsFixOArrange()
        {
            return GetBitmap("BmpAnchorsFixOArrange");
        }

        internal static Bitmap BmpAnchorsFixOArrangeCm66()
        {
            return GetBitmap("BmpAnchorsFixOArrangeCm66");
        }

        /// <summary>
        /// The A, B and C images are three separate lookups. GetBitmap is private and no accessor
        /// takes a letter or an index. Code that chooses one of the three by some setting must
        /// therefore call the matching method itself.
        /// </summary>
        internal static Bitmap BmpAnchorsFixOSimple2A()
        {
            return GetBitmap("BmpAnchorsFixOSimple2A");
        }

        internal static Bitmap BmpAnchorsFixOSimple2B()
        {
            return GetBitmap("BmpAnchorsFixOSimple2B");
        }

        internal static Bitmap BmpAnchorsFixOSimple2C()
        {
            return GetBitmap("BmpAnchorsFixOSimple2C");
        }

        /// <summary>
        /// Simple3 exists in the FixO group but not in the FixR or plain Fix groups, which stop at
        /// Simple2. Code that builds a choice from this naming pattern must keep to the accessors
        /// that exist.
        /// </summary>
        internal static Bitmap BmpAnchorsFixOSimple3A()
        {
            return GetBitmap("BmpAnchorsFixOSimple3A");
        }

        internal static Bitmap BmpAnchorsFixOSimple3B()
        {
            return GetBitmap("BmpAnchorsFixOSimple3B");
        }

        internal static Bitmap BmpAnchorsFixOSimple3C()
        {
            return GetBitmap("BmpAnchorsFixOSimple3C");
        }

        internal static Bitmap BmpAnchorsFixOSimpleA()
        {
            return GetBitmap("BmpAnchorsFixOSimpleA");
        }

        internal static Bitmap BmpAnchorsFixOSimpleB()
        {
            return GetBitmap("BmpAnchorsFixOSimpleB");
        }

        internal static Bitmap BmpAnchorsFixOSimpleC()
        {
            return GetBitmap("BmpAnchorsFixOSimpleC");
        }

        /// <summary>
        /// The Without images are keys of their own. A placeholder here says nothing about whether
        /// the Simple images of the same group exist.
        /// </summary>
        internal static Bitmap BmpAnchorsFixOWithoutA()
        {
            return GetBitmap("BmpAnchorsFixOWithoutA");
        }

        internal static Bitmap BmpAnchorsFixOWithoutB()
        {
            return GetBitmap("BmpAnchorsFixOWithoutB");
        }

        internal static Bitmap BmpAnchorsFixOWithoutC()
        {
            return GetBitmap("BmpAnchorsFixOWithoutC");
        }

        /// <summary>
        /// Plate1 and Plate2 images appear only in the plain Fix group. There is no FixO or FixR
        /// counterpart for them.
        /// </summary>
        internal static Bitmap BmpAnchorsFixPlate1A()
        {
            return GetBitmap("BmpAnchorsFixPlate1A");
        }

        internal static Bitmap BmpAnchorsFixPlate1B()
        {
            return GetBitmap("BmpAnchorsFixPlate1B");
        }

        internal static Bitmap BmpAnchorsFixPlate1C()
        {
            return GetBitmap("BmpAnchorsFixPlate1C");
        }

        internal static Bitmap BmpAnchorsFixPlate2A()
        {
            return GetBitmap("BmpAnchorsFixPlate2A");
        }

        internal static Bitmap BmpAnchorsFixPlate2B()
        {
            return GetBitmap("BmpAnchorsFixPlate2B");
        }

        internal static Bitmap BmpAnchorsFixPlate2C()
        {
            return GetBitmap("BmpAnchorsFixPlate2C");
        }

        /// <summary>
        /// The FixR group starts here. It has Arrange and its Cm66 variant like FixO, but adds a
        /// Trapezoid set, which FixO does not have.
        /// </summary>
        internal static Bitmap BmpAnchorsFixRArrange()
        {
            return GetBitmap("BmpAnchorsFixRArrange");
        }

        internal static Bitmap BmpAnchorsFixRArrangeCm66()
        {
            return GetBitmap("BmpAnchorsFixRArrangeCm66");
        }

        internal static Bitmap BmpAnchorsFixRSimple2A()
        {
            return GetBitmap("BmpAnchorsFixRSimple2A");
        }

        internal static Bitmap BmpAnchorsFixRSimple2B()
        {
            return GetBitmap("BmpAnchorsFixRSimple2B");
        }

        internal static Bitmap BmpAnchorsFixRSimple2C()
        {
            return GetBitmap("BmpAnchorsFixRSimple2C");
        }

        internal static Bitmap BmpAnchorsFixRSimpleA()
        {
            return GetBitmap("BmpAnchorsFixRSimpleA");
        }

        internal static Bitmap BmpAnchorsFixRSimpleB()
        {
            return GetBitmap("BmpAnchorsFixRSimpleB");
        }

        internal static Bitmap BmpAnchorsFixRSimpleC()
        {
            return GetBitmap("BmpAnchorsFixRSimpleC");
        }

        /// <summary>
        /// The FixR group has a single Trapezoid set. The plain Fix group has both Trapezoid and
        /// Trapezoid2.
        /// </summary>
        internal static Bitmap BmpAnchorsFixRTrapezoidA()
        {
            return GetBitmap("BmpAnchorsFixRTrapezoidA");
        }

        internal static Bitmap BmpAnchorsFixRTrapezoidB()
        {
            return GetBitmap("BmpAnchorsFixRTrapezoidB");
        }

        internal static Bitmap BmpAnchorsFixRTrapezoidC()
        {
            return GetBitmap("BmpAnchorsFixRTrapezoidC");
        }

        internal static Bitmap BmpAnchorsFixRWithoutA()
        {
            return GetBitmap("BmpAnchorsFixRWithoutA");
        }

        internal static Bitmap BmpAnchorsFixRWithoutB()
        {
            return GetBitmap("BmpAnchorsFixRWithoutB");
        }

        internal static Bitmap BmpAnchorsFixRWithoutC()
        {
            return GetBitmap("BmpAnchorsFixRWithoutC");
        }

        internal static Bitmap BmpAnchorsFixSimple2A()
        {
            return GetBitmap("BmpAnchorsFixSimple2A");
        }

        internal static Bitmap BmpAnchorsFixSimple2B()
        {
            return GetBitmap("BmpAnchorsFixSimple2B");
        }

        internal static Bitmap BmpAnchorsFixSimple2C()
        {
            return GetBitmap("BmpAnchorsFixSimple2C");
        }

        internal static Bitmap BmpAnchorsFixSimpleA()
        {
            return GetBitmap("BmpAnchorsFixSimpleA");
        }

        internal static Bitmap BmpAnchorsFixSimpleB()
        {
            return GetBitmap("BmpAnchorsFixSimpleB");
        }

        internal static Bitmap BmpAnchorsFixSimpleC()
        {
            return GetBitmap("BmpAnchorsFixSimpleC");
        }

        /// <summary>
        /// Trapezoid2 is a separate key set from Trapezoid; neither one is derived from the other.
        /// </summary>
        internal static Bitmap BmpAnchorsFixTrapezoid2A()
        {
            return GetBitmap("BmpAnchorsFixTrapezoid2A");
        }

        internal static Bitmap BmpAnchorsFixTrapezoid2B()
        {
            return GetBitmap("BmpAnchorsFixTrapezoid2B");
        }

        internal static Bitmap BmpAnchorsFixTrapezoid2C()
        {
            return GetBitmap("BmpAnchorsFixTrapezoid2C");
        }

        internal static Bitmap BmpAnchorsFixTrapezoidA()
        {
            return GetBitmap("BmpAnchorsFixTrapezoidA");
        }

        internal static Bitmap BmpAnchorsFixTrapezoidB()
        {
            return GetBitmap("BmpAnchorsFixTrapezoidB");
        }

        internal static Bitmap BmpAnchorsFixTrapezoidC()
        {
            return GetBitmap("BmpAnchorsFixTrapezoidC");
        }

        internal static Bitmap BmpAnchorsFixWithoutA()
        {
            return GetBitmap("BmpAnchorsFixWithoutA");
        }

        internal static Bitmap BmpAnchorsFixWithoutB()
        {
            return GetBitmap("BmpAnchorsFixWithoutB");
        }

        internal static Bitmap BmpAnchorsFixWithoutC()
        {
            return GetBitmap("BmpAnchorsFixWithoutC");
        }

        /// <summary>
        /// The Pin anchor images start here. They only partly mirror the Fix ones: the PinO group
        /// has Simple1, Simple2 and Without, but has no Arrange images and no Simple3.
        /// </summary>
        internal static Bitmap BmpAnchorsPinOSimple1A()
        {
            return GetBitmap("BmpAnchorsPinOSimple1A");
        }

        internal static Bitmap BmpAnchorsPinOSimple1B()
        {
            return GetBitmap("BmpAnchorsPinOSimple1B");
        }

        internal static Bitmap BmpAnchorsPinOSimple1C()
        {
            return GetBitmap("BmpAnchorsPinOSimple1C");
        }

        internal static Bitmap BmpAnchorsPinOSimple2A()
        {
            return GetBitmap("BmpAnchorsPinOSimple2A");
        }

        internal static Bitmap BmpAnchorsPinOSimple2B()
        {
            return GetBitmap("BmpAnchorsPinOSimple2B");
        }

        internal static Bitmap BmpAnchorsPinOSimple2C()
        {
            return GetBitmap("BmpAnchorsPinOSimple2C");
        }

        internal static Bitmap BmpAnchorsPinOWithoutA()
        {
            return GetBitmap("BmpAnchorsPinOWithoutA");
        }

        internal static Bitmap BmpAnchorsPinOWithoutB()
        {
            return GetBitmap("BmpAnchorsPinOWithoutB");
        }

        internal static Bitmap BmpAnchorsPinOWithoutC()
        {
            return GetBitmap("BmpAnchorsPinOWithoutC");
        }

        /// <summary>
        /// The PinR group has an unnumbered Simple set, one Trapezoid set, and two numbered Without
        /// sets, Without1 and Without2.
        /// </summary>
        internal static Bitmap BmpAnchorsPinRSimpleA()
        {
            return GetBitmap("BmpAnchorsPinRSimpleA");
        }

        internal static Bitmap BmpAnchorsPinRSimpleB()
        {
            return GetBitmap("BmpAnchorsPinRSimpleB");
        }

        internal static Bitmap BmpAnchorsPinRSimpleC()
        {
            return GetBitmap("BmpAnchorsPinRSimpleC");
        }

        internal static Bitmap BmpAnchorsPinRTrapezoidA()
        {
            return GetBitmap("BmpAnchorsPinRTrapezoidA");
        }

        internal static Bitmap BmpAnchorsPinRTrapezoidB()
        {
            return GetBitmap("BmpAnchorsPinRTrapezoidB");
        }

        internal static Bitmap BmpAnchorsPinRTrapezoidC()
        {
            return GetBitmap("BmpAnchorsPinRTrapezoidC");
        }

        internal static Bitmap BmpAnchorsPinRWithout1A()
        {
            return GetBitmap("BmpAnchorsPinRWithout1A");
        }

        internal static Bitmap BmpAnchorsPinRWithout1B()
        {
            return GetBitmap("BmpAnchorsPinRWithout1B");
        }

        internal static Bitmap BmpAnchorsPinRWithout1C()
        {
            return GetBitmap("BmpAnchorsPinRWithout1C");
        }

        internal static Bitmap BmpAnchorsPinRWithout2A()
        {
            return GetBitmap("BmpAnchorsPinRWithout2A");
        }

        internal static Bitmap BmpAnchorsPinRWithout2B()
        {
            return GetBitmap("BmpAnchorsPinRWithout2B");
        }

        internal static Bitmap BmpAnchorsPinRWithout2C()
        {
            return GetBitmap("BmpAnchorsPinRWithout2C");
        }

        /// <summary>
        /// The plain Pin group has the widest numbering. Simple and Trapezoid each run 1 to 3, and
        /// Without appears as Without1, Without2 and an unnumbered set.
        /// </summary>
        internal static Bitmap BmpAnchorsPinSimple1A()
        {
            return GetBitmap("BmpAnchorsPinSimple1A");
        }

        internal static Bitmap BmpAnchorsPinSimple1B()
        {
            return GetBitmap("BmpAnchorsPinSimple1B");
        }

        internal static Bitmap BmpAnchorsPinSimple1C()
        {
            return GetBitmap("BmpAnchorsPinSimple1C");
        }

        internal static Bitmap BmpAnchorsPinSimple2A()
        {
            return GetBitmap("BmpAnchorsPinSimple2A");
        }

        internal static Bitmap BmpAnchorsPinSimple2B()
        {
            return GetBitmap("BmpAnchorsPinSimple2B");
        }

        internal static Bitmap BmpAnchorsPinSimple2C()
        {
            return GetBitmap("BmpAnchorsPinSimple2C");
        }

        internal static Bitmap BmpAnchorsPinSimple3A()
        {
            return GetBitmap("BmpAnchorsPinSimple3A");
        }

        internal static Bitmap BmpAnchorsPinSimple3B()
        {
            return GetBitmap("BmpAnchorsPinSimple3B");
        }

        internal static Bitmap BmpAnchorsPinSimple3C()
        {
            return GetBitmap("BmpAnchorsPinSimple3C");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid1A()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid1A");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid1B()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid1B");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid1C()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid1C");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid2A()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid2A");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid2B()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid2B");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid2C()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid2C");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid3A()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid3A");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid3B()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid3B");
        }

        internal static Bitmap BmpAnchorsPinTrapezoid3C()
        {
            return GetBitmap("BmpAnchorsPinTrapezoid3C");
        }

        internal static Bitmap BmpAnchorsPinWithout1A()
        {
            return GetBitmap("BmpAnchorsPinWithout1A");
        }

        internal static Bitmap BmpAnchorsPinWithout1B()
        {
            return GetBitmap("BmpAnchorsPinWithout1B");
        }

        internal static Bitmap BmpAnchorsPinWithout1C()
        {
            return GetBitmap("BmpAnchorsPinWithout1C");
        }

        internal static Bitmap BmpAnchorsPinWithout2A()
        {
            return GetBitmap("BmpAnchorsPinWithout2A");
        }

        /// <summary>
        /// Without2 is the only set in the plain Pin group with a Cm variant, and each of its
        /// letters A, B and C has one. Each Cm variant is its own key and is not derived from the
        /// image without the suffix.
        /// </summary>
        internal static Bitmap BmpAnchorsPinWithout2ACm()
        {
            return GetBitmap("BmpAnchorsPinWithout2ACm");
        }

        internal static Bitmap BmpAnchorsPinWithout2B()
        {
            return GetBitmap("BmpAnchorsPinWithout2B");
        }

        internal static Bitmap BmpAnchorsPinWithout2BCm()
        {
            return GetBitmap("BmpAnchorsPinWithout2BCm");
        }

        internal static Bitmap BmpAnchorsPinWithout2C()
        {
            return GetBitmap("BmpAnchorsPinWithout2C");
        }

        internal static Bitmap BmpAnchorsPinWithout2CCm()
        {
            return GetBitmap("BmpAnchorsPinWithout2CCm");
        }

        /// <summary>
        /// The unnumbered Without keys are distinct from Without1 and Without2. Dropping the digit
        /// from a name reaches a different image, not a default one.
        /// </summary>
        internal static Bitmap BmpAnchorsPinWithoutA()
        {
            return GetBitmap("BmpAnchorsPinWithoutA");
        }

        internal static Bitmap BmpAnchorsPinWithoutB()
        {
            return GetBitmap("BmpAnchorsPinWithoutB");
        }

        internal static Bitmap BmpAnchorsPinWithoutC()
        {
            return GetBitmap("BmpAnchorsPinWithoutC");
        }

        /// <summary>
        /// The Bmp images from here on are single images rather than lettered sets. Each is still
        /// resolved by its own key on every call.
        /// </summary>
        internal static Bitmap BmpAngles()
        {
            return GetBitmap("BmpAngles");
        }

        internal static Bitmap BmpBearing()
        {
            return GetBitmap("BmpBearing");
        }

        internal static Bitmap BmpColumnAngles()
        {
            return GetBitmap("BmpColumnAngles");
        }

        /// <summary>
        /// This key shares its Cm66LRdiag suffix with BmpStiffCm66LRdiag further down, but the two
        /// are separate entries.
        /// </summary>
        internal static Bitmap BmpColumnCm66LRdiag()
        {
            return GetBitmap("BmpColumnCm66LRdiag");
        }

        internal static Bitmap BmpColumnComplex()
        {
            return GetBitmap("BmpColumnComplex");
        }

        internal static Bitmap BmpColumnSimpleStiffsI()
        {
            return GetBitmap("BmpColumnSimpleStiffsI");
        }

        internal static Bitmap BmpColumnSimpleStiffsO()
        {
            return GetBitmap("BmpColumnSimpleStiffsO");
        }

        internal static Bitmap BmpColumnSimpleStiffsPlateI()
        {
            return GetBitmap("BmpColumnSimpleStiffsPlateI");
        }

        internal static Bitmap BmpColumnSimpleStiffsR()
        {
            return GetBitmap("BmpColumnSimpleStiffsR");
        }

        internal static Bitmap BmpColumnTrapezoidStiffsI()
        {
            return GetBitmap("BmpColumnTrapezoidStiffsI");
        }

        internal static Bitmap BmpColumnTrapezoidStiffsPlateI()
        {
            return GetBitmap("BmpColumnTrapezoidStiffsPlateI");
        }

        internal static Bitmap BmpColumnTrapezoidStiffsR()
        {
            return GetBitmap("BmpColumnTrapezoidStiffsR");
        }

        internal static Bitmap BmpColumnWithoutStiffsI()
        {
            return GetBitmap("BmpColumnWithoutStiffsI");
        }

        internal static Bitmap BmpColumnWithoutStiffsO()
        {
            return GetBitmap("BmpColumnWithoutStiffsO");
        }

        internal static Bitmap BmpColumnWithoutStiffsR()
        {
            return GetBitmap("BmpColumnWithoutStiffsR");
        }

        internal static Bitmap BmpFoot()
        {
            return GetBitmap("BmpFoot");
        }

        internal static Bitmap BmpFootTg()
        {
            return GetBitmap("BmpFootTg");
        }

        /// <summary>
        /// Seven Cm66 stiffener images follow: None, Li, Ri, Ldiag, Rdiag, LRi and LRdiag. Each one
        /// is its own lookup.
        /// </summary>
        internal static Bitmap BmpStiffCm66LRdiag()
        {
            return GetBitmap("BmpStiffCm66LRdiag");
        }

        internal static Bitmap BmpStiffCm66LRi()
        {
            return GetBitmap("BmpStiffCm66LRi");
        }

        internal static Bitmap BmpStiffCm66Ldiag()
        {
            return GetBitmap("BmpStiffCm66Ldiag");
        }

        internal static Bitmap BmpStiffCm66Li()
        {
            return GetBitmap("BmpStiffCm66Li");
        }

        internal static Bitmap BmpStiffCm66None()
        {
            return GetBitmap("BmpStiffCm66None");
        }

        internal static Bitmap BmpStiffCm66Rdiag()
        {
            return GetBitmap("BmpStiffCm66Rdiag");
        }

        internal static Bitmap BmpStiffCm66Ri()
        {
            return GetBitmap("BmpStiffCm66Ri");
        }

        /// <summary>
        /// The StiffI images include Simple 1 to 3 and Trapezoid 1 to 2, and each set also has a
        /// Plate variant.
        /// </summary>
        internal static Bitmap BmpStiffISimple1()
        {
            return GetBitmap("BmpStiffISimple1");
        }

        internal static Bitmap BmpStiffISimple2()
        {
            return GetBitmap("BmpStiffISimple2");
        }

        internal static Bitmap BmpStiffISimple3()
        {
            return GetBitmap("BmpStiffISimple3");
        }

        internal static Bitmap BmpStiffISimplePlate()
        {
            return GetBitmap("BmpStiffISimplePlate");
        }

        internal static Bitmap BmpStiffITrapezoid1()
        {
            return GetBitmap("BmpStiffITrapezoid1");
        }

        internal static Bitmap BmpStiffITrapezoid2()
        {
            return GetBitmap("BmpStiffITrapezoid2");
        }

        internal static Bitmap BmpStiffITrapezoidPlate()
        {
            return GetBitmap("BmpStiffITrapezoidPlate");
        }

        internal static Bitmap BmpStiffO1()
        {
            return GetBitmap("BmpStiffO1");
        }

        internal static Bitmap BmpStiffO2()
        {
            return GetBitmap("BmpStiffO2");
        }

        /// <summary>
        /// Pn90 variants exist only for O2 here and for R2 below; no other numbered O or R image
        /// has one.
        /// </summary>
        internal static Bitmap BmpStiffO2Pn90()
        {
            return GetBitmap("BmpStiffO2Pn90");
        }

        internal static Bitmap BmpStiffO3()
        {
            return GetBitmap("BmpStiffO3");
        }

        internal static Bitmap BmpStiffO4()
        {
            return GetBitmap("BmpStiffO4");
        }

        /// <summary>
        /// The R stiffener set runs 1 to 3, one shorter than the O set above it, which runs 1 to 4.
        /// </summary>
        internal static Bitmap BmpStiffR1()
        {
            return GetBitmap("BmpStiffR1");
        }

        internal static Bitmap BmpStiffR2()
        {
            return GetBitmap("BmpStiffR2");
        }

        internal static Bitmap BmpStiffR2Pn90()
        {
            return GetBitmap("BmpStiffR2Pn90");
        }

        internal static Bitmap BmpStiffR3()
        {
            return GetBitmap("BmpStiffR3");
        }

        internal static Bitmap BmpWedge()
        {
            return GetBitmap("BmpWedge");
        }

        /// <summary>
        /// The four Welds images are independent keys. Choosing among them is left to the calling
        /// code.
        /// </summary>
        internal static Bitmap BmpWeldsWithStiffs()
        {
            return GetBitmap("BmpWeldsWithStiffs");
        }

        internal static Bitmap BmpWeldsWithoutStiffs()
        {
            return GetBitmap("BmpWeldsWithoutStiffs");
        }

        internal static Bitmap BmpWeldsWithoutWedgeStiffs()
        {
            return GetBitmap("BmpWeldsWithoutWedgeStiffs");
        }

        internal static Bitmap BmpWeldsWithoutWedgeWithStiff()
        {
            return GetBitmap("BmpWeldsWithoutWedgeWithStiff");
        }

        /// <summary>
        /// The Combo images begin here. ComboAnchorType runs 1 to 5 with no accessor for any other
        /// number, so code that maps a numeric type onto these methods must keep within that range
        /// itself.
        /// </summary>
        internal static Bitmap ComboAnchorType1()
        {
            return GetBitmap("ComboAnchorType1");
        }

        internal static Bitmap ComboAnchorType2()
        {
            return GetBitmap("ComboAnchorType2");
        }

        internal static Bitmap ComboAnchorType3()
        {
            return GetBitmap("ComboAnchorType3");
        }

        internal static Bitmap ComboAnchorType4()
        {
            return GetBitmap("ComboAnchorType4");
        }

        internal static Bitmap ComboAnchorType5()
        {
            return GetBitmap("ComboAnchorType5");
        }

        /// <summary>
        /// The ComboAnchoragePinCm66 set has one image each for I, O and R, with no numbering.
        /// </summary>
        internal static Bitmap ComboAnchoragePinCm66I()
        {
            return GetBitmap("ComboAnchoragePinCm66I");
        }

        internal static Bitmap ComboAnchoragePinCm66O()
        {
            return GetBitmap("ComboAnchoragePinCm66O");
        }

        internal static Bitmap ComboAnchoragePinCm66R()
        {
            return GetBitmap("ComboAnchoragePinCm66R");
        }

        /// <summary>
        /// The Pn90 anchorage images run 1 to 3 for each of I, O and R, which makes nine separate
        /// keys.
        /// </summary>
        internal static Bitmap ComboAnchoragePinPn90I1()
        {
            return GetBitmap("ComboAnchoragePinPn90I1");
        }

        internal static Bitmap ComboAnchoragePinPn90I2()
        {
            return GetBitmap("ComboAnchoragePinPn90I2");
        }

        internal static Bitmap ComboAnchoragePinPn90I3()
        {
            return GetBitmap("ComboAnchoragePinPn90I3");
        }

        internal static Bitmap ComboAnchoragePinPn90O1()
        {
            return GetBitmap("ComboAnchoragePinPn90O1");
        }

        internal static Bitmap ComboAnchoragePinPn90O2()
        {
            return GetBitmap("ComboAnchoragePinPn90O2");
        }

        internal static Bitmap ComboAnchoragePinPn90O3()
        {
            return GetBitmap("ComboAnchoragePinPn90O3");
        }

        internal static Bitmap ComboAnchoragePinPn90R1()
        {
            return GetBitmap("ComboAnchoragePinPn90R1");
        }

        internal static Bitmap ComboAnchoragePinPn90R2()
        {
            return GetBitmap("ComboAnchoragePinPn90R2");
        }

        internal static Bitmap ComboAnchoragePinPn90R3()
        {
            return GetBitmap("ComboAnchoragePinPn90R3");
        }

        /// <summary>
        /// The ComboStiffProfI sets differ in length. Bracket has only 1, Simple and SimpleTop run
        /// 1 to 7, Trapezoid and TrapezoidTop run 1 to 8, and Welded runs 1 to 6. A number outside
        /// a set's range has no accessor.
        /// </summary>
        internal static Bitmap ComboStiffProfIBracket1()
        {
            return GetBitmap("ComboStiffProfIBracket1");
        }

        internal static Bitmap ComboStiffProfISimple1()
        {
            return GetBitmap("ComboStiffProfISimple1");
        }

        internal static Bitmap ComboStiffProfISimple2()
        {
            return GetBitmap("ComboStiffProfISimple2");
        }

        internal static Bitmap ComboStiffProfISimple3()
        {
            return GetBitmap("ComboStiffProfISimple3");
        }

        internal static Bitmap ComboStiffProfISimple4()
        {
            return GetBitmap("ComboStiffProfISimple4");
        }

        internal static Bitmap ComboStiffProfISimple5()
        {
            return GetBitmap("ComboStiffProfISimple5");
        }

        internal static Bitmap ComboStiffProfISimple6()
        {
            return GetBitmap("ComboStiffProfISimple6");
        }

        internal static Bitmap ComboStiffProfISimple7()
        {
            return GetBitmap("ComboStiffProfISimple7");
        }

        /// <summary>
        /// Each Top image is its own key. A missing Top image gives a placeholder even when the
        /// plain image with the same number exists.
        /// </summary>
        internal static Bitmap ComboStiffProfISimpleTop1()
        {
            return GetBitmap("ComboStiffProfISimpleTop1");
        }

        internal static Bitmap ComboStiffProfISimpleTop2()
        {
            return GetBitmap("ComboStiffProfISimpleTop2");
        }

        internal static Bitmap ComboStiffProfISimpleTop3()
        {
            return GetBitmap("ComboStiffProfISimpleTop3");
        }

        internal static Bitmap ComboStiffProfISimpleTop4()
        {
            return GetBitmap("ComboStiffProfISimpleTop4");
        }

        internal static Bitmap ComboStiffProfISimpleTop5()
        {
            return GetBitmap("ComboStiffProfISimpleTop5");
        }

        internal static Bitmap ComboStiffProfISimpleTop6()
        {
            return GetBitmap("ComboStiffProfISimpleTop6");
        }

        internal static Bitmap ComboStiffProfISimpleTop7()
        {
            return GetBitmap("ComboStiffProfISimpleTop7");
        }

        /// <summary>
        /// This Trapezoid set runs one number past the Simple sets, to 8.
        /// </summary>
        internal static Bitmap ComboStiffProfITrapezoid1()
        {
            return GetBitmap("ComboStiffProfITrapezoid1");
        }

        internal static Bitmap ComboStiffProfITrapezoid2()
        {
            return GetBitmap("ComboStiffProfITrapezoid2");
        }

        internal static Bitmap ComboStiffProfITrapezoid3()
        {
            return GetBitmap("ComboStiffProfITrapezoid3");
        }

        internal static Bitmap ComboStiffProfITrapezoid4()
        {
            return GetBitmap("ComboStiffProfITrapezoid4");
        }

        internal static Bitmap ComboStiffProfITrapezoid5()
        {
            return GetBitmap("ComboStiffProfITrapezoid5");
        }

        internal static Bitmap ComboStiffProfITrapezoid6()
        {
            return GetBitmap("ComboStiffProfITrapezoid6");
        }

        internal static Bitmap ComboStiffProfITrapezoid7()
        {
            return GetBitmap("ComboStiffProfITrapezoid7");
        }

        internal static Bitmap ComboStiffProfITrapezoid8()
        {
            return GetBitmap("ComboStiffProfITrapezoid8");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop1()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop1");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop2()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop2");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop3()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop3");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop4()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop4");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop5()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop5");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop6()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop6");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop7()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop7");
        }

        internal static Bitmap ComboStiffProfITrapezoidTop8()
        {
            return GetBitmap("ComboStiffProfITrapezoidTop8");
        }

        /// <summary>
        /// The Welded set has no Top counterpart among these accessors.
        /// </summary>
        internal static Bitmap ComboStiffProfIWelded1()
        {
            return GetBitmap("ComboStiffProfIWelded1");
        }

        internal static Bitmap ComboStiffProfIWelded2()
        {
            return GetBitmap("ComboStiffProfIWelded2");
        }

        internal static Bitmap ComboStiffProfIWelded3()
        {
            return GetBitmap("ComboStiffProfIWelded3");
        }

        internal static Bitmap ComboStiffProfIWelded4()
        {
            return GetBitmap("ComboStiffProfIWelded4");
        }

        internal static Bitmap ComboStiffProfIWelded5()
        {
            return GetBitmap("ComboStiffProfIWelded5");
        }

        internal static Bitmap ComboStiffProfIWelded6()
        {
            return GetBitmap("ComboStiffProfIWelded6");
        }

        /// <summary>
        /// The O set runs 1 to 7, but OTop runs only 1 to 3, so not every plain O image has a Top
        /// partner.
        /// </summary>
        internal static Bitmap ComboStiffProfO1()
        {
            return GetBitmap("ComboStiffProfO1");
        }

        internal static Bitmap ComboStiffProfO2()
        {
            return GetBitmap("ComboStiffProfO2");
        }

        internal static Bitmap ComboStiffProfO3()
        {
            return GetBitmap("ComboStiffProfO3");
        }

        internal static Bitmap ComboStiffProfO4()
        {
            return GetBitmap("ComboStiffProfO4");
        }

        internal static Bitmap ComboStiffProfO5()
        {
            return GetBitmap("ComboStiffProfO5");
        }

        internal static Bitmap ComboStiffProfO6()
        {
            return GetBitmap("ComboStiffProfO6");
        }

        internal static Bitmap ComboStiffProfO7()
        {
            return GetBitmap("ComboStiffProfO7");
        }

        internal static Bitmap ComboStiffProfOTop1()
        {
            return GetBitmap("ComboStiffProfOTop1");
        }

        internal static Bitmap ComboStiffProfOTop2()
        {
            return GetBitmap("ComboStiffProfOTop2");
        }

        internal static Bitmap ComboStiffProfOTop3()
        {
            return GetBitmap("ComboStiffProfOTop3");
        }

        /// <summary>
        /// The R set runs 1 to 5 and RTop runs 1 to 4. Number 5 has no Top partner here.
        /// </summary>
        internal static Bitmap ComboStiffProfR1()
        {
            return GetBitmap("ComboStiffProfR1");
        }

        internal static Bitmap ComboStiffProfR2()
        {
            return GetBitmap("ComboStiffProfR2");
        }

        internal static Bitmap ComboStiffProfR3()
        {
            return GetBitmap("ComboStiffProfR3");
        }

        internal static Bitmap ComboStiffProfR4()
        {
            return GetBitmap("ComboStiffProfR4");
        }

        internal static Bitmap ComboStiffProfR5()
        {
            return GetBitmap("ComboStiffProfR5");
        }

        internal static Bitmap ComboStiffProfRTop1()
        {
            return GetBitmap("ComboStiffProfRTop1");
        }

        internal static Bitmap ComboStiffProfRTop2()
        {
            return GetBitmap("ComboStiffProfRTop2");
        }

        internal static Bitmap ComboStiffProfRTop3()
        {
            return GetBitmap("ComboStiffProfRTop3");
        }

        internal static Bitmap ComboStiffProfRTop4()
        {
            return GetBitmap("ComboStiffProfRTop4");
        }

        /// <summary>
        /// The three wedge combo images are No, Prof and X. ComboWedgeNo is an image like the
        /// others: when absent it comes back as a placeholder, never as null.
        /// </summary>
        internal static Bitmap ComboWedgeNo()
        {
            return GetBitmap("ComboWedgeNo");
        }

        internal static Bitmap ComboWedgeProf()
        {
            return GetBitmap("ComboWedgeProf");
        }

        internal static Bitmap ComboWedgeX()
        {
            return GetBitmap("ComboWedgeX");
        }
    }
}
