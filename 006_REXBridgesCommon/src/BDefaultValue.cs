/*
 * A central table of default values for the bridge library. Each value is a static field inside
 * nested abstract classes that serve only as name paths, such as BDefaultValue.Forms.BPanel.BSize
 * or BDefaultValue.Bridge.BGirder.DefaultHeight. The Forms group sets margins, paddings and sizes
 * for custom controls. The Bridge group holds geometric defaults for abutments, piers, bearings,
 * girders and deck parts. The Extension group holds names, splitter distances, a form size and
 * display colors. A few values are computed from others during type initialization, so declaration
 * order affects what callers read.
 */
using System.Drawing;
using System.Windows.Forms;

namespace REX.Bridges.Common
{
    /// <summary>
    /// None of these abstract classes can be created; the nesting only groups members. Int, double
    /// and string defaults are const, and the compiler copies them into calling assemblies, so
    /// changing one means rebuilding those callers. Padding and Size are structs and cannot be
    /// const, so they are static readonly and are read at run time.
    /// </summary>
    public abstract class BDefaultValue
    {
        public abstract class Forms
        {
            public abstract class BComboBox
            {
                /// <summary>
                /// Padding(3) puts 3 on all four sides. A Size of (0, 0) for MaximumSize or
                /// MinimumSize equals Size.Empty, which Windows Forms treats as no limit. The same
                /// pattern repeats in most sibling control classes below.
                /// </summary>
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BDataGirdViewRadioButton
            {
                /// <summary>
                /// The checked index starts at -1, which is below every non-negative index.
                /// </summary>
                public const int CheckedIndexDefault = -1;
            }

            public abstract class BDataGridView
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BEditBox
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Padding BPadding = new Padding(0);
            }

            public abstract class BEDitBoxParameterControl
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BFlowLayoutPanel
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BGroupBox
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BGroupFlowLayoutPanel
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                /// <summary>
                /// Here the top padding is 16 while left, right and bottom stay at 3 (Padding takes
                /// left, top, right, bottom). BGroupPanel uses the same values.
                /// </summary>
                public static readonly Padding BPadding = new Padding(3, 16, 3, 3);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BGroupPanel
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(3, 16, 3, 3);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BImageComboBox
            {
                public static readonly Padding BMargin = new Padding(3);
                /// <summary>
                /// Minimum, maximum and default size are all 80 by 56. This pins the control at
                /// that size, unlike the unbounded (0, 0) limits used elsewhere.
                /// </summary>
                public static readonly Size BMaximumSize = new Size(80, 56);
                public static readonly Size BMinimumSize = new Size(80, 56);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(80, 56);
            }

            public abstract class BImagesPanel
            {
                /// <summary>
                /// Most of these defaults are stored as text, such as "96, 96" for the thumbnail
                /// size and "Black" for the selected border. Whatever reads them has to convert the
                /// text into a Size, Padding or Color itself.
                /// </summary>
                public const int ImagePaddingTop = 0;
                public const string SelectedThumbnailBackgroundColorString = "Transparent";
                public const string SelectedThumbnailBorderColorString = "Black";
                public const string ThumbnailBackgroundColorString = "Transparent";
                public const string ThumbnailBorderColorString = "Transparent";
                public const string ThumbnailMarginString = "4, 4, 4, 4";
                public const string ThumbnailSizeString = "96, 96";
            }

            public abstract class BPanel
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class Bridge
            {
                public abstract class BElementsControl
                {
                    public const string Name = "BElementsControl";
                }
            }

            public abstract class BSingleTabPanel
            {
                public static readonly Padding BMargin = new Padding(3);
                /// <summary>
                /// The padding is uneven: 5 on the left and 7 on the top, right and bottom. No
                /// minimum or maximum size is defined for this panel.
                /// </summary>
                public static readonly Padding BPadding = new Padding(5, 7, 7, 7);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BSplitPanel
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BTabControl
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }

            public abstract class BUnitObjectExtensionControl
            {
                public const double CorrectValue2 = 0.0;
                /// <summary>
                /// CorrectText has no initializer, so it stays null unless other code assigns it.
                /// </summary>
                public static readonly string CorrectText;
            }

            public abstract class BUserControl
            {
                public static readonly Padding BMargin = new Padding(3);
                public static readonly Size BMaximumSize = new Size(0, 0);
                public static readonly Size BMinimumSize = new Size(0, 0);
                public static readonly Padding BPadding = new Padding(0);
                public static readonly Size BSize = new Size(200, 100);
            }
        }

        public abstract class Geometry
        {
            public abstract class BCrossSection
            {

                public const double Height = 0.1;

            
            }
        }

       

        /// <summary>
        /// Inside BDefaultValue, the simple name Bridge means this class. Forms has its own nested
        /// Bridge class, and the two can only be told apart by their full paths.
        /// </summary>
        public abstract class Bridge
        {

            public abstract class BElement
            {
                public const double BackStationPropertyDefault = 0.0;

                public const double StationPropertyDefault = 0.0;

            }

            public abstract class BAbutment
            {
                /// <summary>
                /// These defaults are mutable static fields rather than const, so any code can
                /// change them at run time. DefaultDeckOffset is computed once, when BAbutment is
                /// initialized, as 0.1 × 0.6 = 0.06. A later change to DefaultBentDistance does not
                /// update it. Static fields initialize in textual order, so DefaultBentDistance
                /// must stay above it; otherwise the formula would read 0 and give 0.
                /// </summary>
                public static double DefaultBentDistance = 0.6;
                public static double DefaultBentDepth1 = 0.4;
                public static double DefaultBackWallDepth = 0.4;
                public static double DefaultAbutmentDepth = 1.0;
                public static double DefaultDeckOffset = 0.1 * DefaultBentDistance;
                public static double DefaultGroundLevelOffset = 1.5;

            }


            public abstract class BBearing
            {
                public static double DefaultBearingHeight = 0.2;
                public static double DefaultBearingDepth = 0.3;
                public static double DefautlBearingWidth = 0.3;

            }
            public abstract class BBearingPedestal
            {
                public static double DefaultBearingPedestalWidth1 = 0.7;
                public static double DefaultBearingPedestalWidth2 = 0.7;
                public static double DefaultBearingPedestalDepth1 = 0.35; 
                public static double DefaultBearingPedestalDepth2 = 0.35;
                

            }
            public abstract class BBearingSet
            {
                public static double DefaultBearingPedestalMinHeight = 0.1;
                public static double DefaultLeftmostBearingOffset = 1.2;
                public static double DefaultRightmostBearingOffset = 1.2;
            }




            public abstract class BBridge
            {
            }
            public abstract class BGirder
            {
                public static double DefaultTopWidth = 0.3;
                public static double DefaultCenterWidth = 0.15;
                public static double DefaultHeight = 0.7;
                public static double DefaultTopHeight = 0.1;
                public static double DefaultTopSlopeHeight = 0.07;
                public static double DefaultBottomSlopeHeight = 0.1;
                public static double DefaultBottomHeight = 0.12;
                public static double DefautlBottomWidth = 0.4;

            }
            public abstract class BGirderSet
            {
                /// <summary>
                /// DefaultNumberOfGirders is a count, 4. The other girder-set defaults are
                /// distances, with equal leftmost and rightmost offsets of 1.0.
                /// </summary>
                public static int DefaultNumberOfGirders = 4;
                public static double DefaultGirderEndOffset = 0.2;
                public static double DefaultBearingOffsetFromSupportCL = 0.4;
                public static double DefaultLeftmostGirderOffset = 1.0;
                public static double DefaultRightmostGirderOffset = 1.0;
           
            }
            public abstract class BHaunch
            {
                /// <summary>
                /// DefaultHaunchWidth is taken from BGirder.DefaultTopWidth when BHaunch is
                /// initialized: 0.3 × 1.2 = 0.36. Because the girder field is mutable, the result
                /// depends on its value at that moment, and later changes do not reach this field.
                /// </summary>
                public static double DefaultHaunchWidth = BDefaultValue.Bridge.BGirder.DefaultTopWidth * 1.2;
                public static double DefaultHaunchMinHeight = 0.15;
                /// <summary>
                /// The angles hold whatever BExMath.DegToRadians returns for 45, not the number 45.
                /// The full namespace path is needed because, inside BDefaultValue, the simple name
                /// Geometry resolves to the nested BDefaultValue.Geometry class.
                /// </summary>
                public static double DefaultHaunchAngle = REX.Bridges.Common.Geometry.BExMath.DegToRadians(45);

                public static double DefaultHaunchHeightWithAngle = 0.05;
                public static double DefaultHaunchBottomAngle = REX.Bridges.Common.Geometry.BExMath.DegToRadians(45);
            }

            public abstract class BMassDeck
            {
                public const double Height = 0.7;
               
            }
            public abstract class BMassRoadway
            {
                public const double Height = 0.07;
                public const double EndOffsetFromAbutmentCL = 1.25;//default lenth from abutement to front end
            }

            public abstract class BMassBarrier
            {
                /// <summary>
                /// The barrier keeps its own 1.25, so changing the roadway value does not move the
                /// barrier end.
                /// </summary>
                public const double EndOffsetFromAbutmentCL = 1.25;
            }


            public abstract class BPier
            {
                public static double DefaultPierDepth = 1.5;
                public static double DefaultGroundLevelOffset = 1.0;
                public static double DefaultCapHeight = 0.8;
                public static double DefaultFoundationHeight = 0.5;
            }
            public abstract class BSupport
            {
                /// <summary>
                /// The allowed skew range is symmetric, from -60 to 60 degrees, passed through
                /// DegToRadians. Minimum abutment height depends on wings: 2.0 with wings, 1.0
                /// without. Piers also have a minimum of 1.0.
                /// </summary>
                public static double SKEWANGLE_MINVALUE = REX.Bridges.Common.Geometry.BExMath.DegToRadians(-60);
                public static double SKEWANGLE_MAXVALUE = REX.Bridges.Common.Geometry.BExMath.DegToRadians(60);
                public static double MIN_HEIGHT_ABUTMENT_WITH_WINGS = 2.0;
                public static double MIN_HEIGHT_ABUTMENT_NO_WINGS = 1.0;
                public static double MIN_HEIGHT_PIER = 1.0;

                public static double DefaultAlignmentOffset = 0.5;
                public static double DefaultTopologyPointOffset = 10.0;





            }

        }

        public abstract class Extension
        {
            public abstract class BExtension
            {
                /// <summary>
                /// CommonName is the library's namespace written as a string constant.
                /// </summary>
                public const string CommonName = "REX.Bridges.Common";
            }

            /// <summary>
            /// Two classes are named BExtensionControlsBridge. This one, under Extension, holds
            /// splitter distances of 250 and 140. The one under Extension.Common holds the 900 by
            /// 750 main form size. Callers must use the matching path.
            /// </summary>
            public abstract class BExtensionControlsBridge
            {
                public const int ElementControlVerticalSplitterDistance = 250;
                public const int VSplitDistance = 140;
            }

            public abstract class Common
            {
              

                public abstract class BExtensionControlsBridge
                {
                 
                    public static readonly Size MainFormSize = new Size(900, 750);


                }
            }

            public abstract class Civil3D
            {
                public abstract class Colors
                {
                  
                        
                    /// <summary>
                    /// Color.FromArgb with three arguments gives a fully opaque color. Abutment and
                    /// Pier share one value, Deck and Haunch share one gray, and Bearing and
                    /// BearingPedestal are both white. These parts therefore cannot be told apart
                    /// by default color alone.
                    /// </summary>
                    public static readonly Color Abutment = Color.FromArgb(255, 102, 0);
                    public static readonly Color Pier = Color.FromArgb(255, 102, 0);
                    public static readonly Color Barrier = Color.FromArgb(255, 0, 0);
                    public static readonly Color Bearing = Color.FromArgb(255, 255, 255);
                    public static readonly Color BearingPedestal = Color.FromArgb(255, 255, 255);
                    public static readonly Color Deck = Color.FromArgb(192, 192, 192);
                    public static readonly Color Girder = Color.FromArgb(51, 102, 0);
                    public static readonly Color Haunch = Color.FromArgb(192, 192, 192);
                    public static readonly Color Roadway = Color.FromArgb(0, 128, 255);
                    public static readonly Color TestGreen = Color.FromArgb(0, 255, 0);

                }
            }
        }
    }


   
}
