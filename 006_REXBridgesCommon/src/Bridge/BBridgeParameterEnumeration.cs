/*
 * Gathers the string keys that name bridge-element parameters and validation rules, grouped as
 * constants in nested abstract classes, one group per element kind. Element classes pass these
 * strings as the identifier when they create a parameter; BDeckWithHaunches does this with the
 * four DeckWithHaunches keys. Nested groups inherit one another, so a derived group also exposes
 * its base group's constants, and several groups repeat or hide an inherited name. The string
 * value identifies a parameter, not the C# name. Some names map to different text, and some
 * distinct names share one string.
 */
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Holds no instance data. Only the nested groups and their constants matter to callers, and
    /// none of them needs an instance to be created.
    /// </summary>
    public abstract class BBridgeParameterEnumeration
    {
        static BBridgeParameterEnumeration()
        { }
        protected BBridgeParameterEnumeration() { }

        #region Validation rule name

        /// <summary>
        /// Names of validation rules, kept apart from the parameter symbols below. These strings
        /// label checks, not parameters.
        /// </summary>
        public abstract class ValidationRule
        {
            static ValidationRule()
            { }
            protected ValidationRule() { }

            public abstract class BBearingSet
            {
                /// <summary>
                /// The four rule names bound a bearing set's outermost bearings, on the left and
                /// the right, against either the alignment or the center. Each text equals its
                /// constant's name with the ValidationRuleName part removed, and carries no group
                /// prefix.
                /// </summary>
                public const string ValidationRuleNameLeftmostBearingOffsetToAlignment = "LeftmostBearingOffsetToAlignment";
                public const string ValidationRuleNameRightmostBearingOffsetToAlignment = "RightmostBearingOffsetToAlignment";
                public const string ValidationRuleNameLeftmostBearingOffsetToCenter = "LeftmostBearingOffsetToCenter";
                public const string ValidationRuleNameRightmostBearingOffsetToCenter = "RightmostBearingOffsetToCenter";

                static BBearingSet()
                { }
                protected BBearingSet() { }
            }
        }

        #endregion

        #region Parameter symbol

        /// <summary>
        /// Base group for positioned elements. Deck, Roadway, Barrier, Bearings, Support and
        /// SpannedElement inherit it, so for example Deck.Station resolves to "Station".
        /// </summary>
        public abstract class Element
        {
            static Element()
            { }
            protected Element() { }

            /// <summary>
            /// Being const, these strings are copied into every assembly that references them when
            /// that assembly is built. Changing a value therefore needs those assemblies rebuilt
            /// too.
            /// </summary>
            public const string Station = "Station";
            public const string SkewAngle = "SkewAngle";
            public const string Azimuth = "Azimuth";
            public const string Name = "Name";
            public const string Side = "Side";
            public const string SideOffset = "SideOffset";
        }

        /// <summary>
        /// Adds front and back variants for elements that span between two supports. Girder
        /// inherits them along with the Element keys.
        /// </summary>
        public abstract class SpannedElement : Element
        {
            static SpannedElement()
            { }
            protected SpannedElement() { }

            /// <summary>
            /// FrontStation and BackStation carry the same text as Common.FrontStation and
            /// Common.BackStation, so both paths give one key.
            /// </summary>
            public const string FrontAzimuth = "FrontAzimuth";
            public const string FrontOffsetFromSupportStation = "FrontOffsetFromSupportStation";
            public const string FrontSideOffset = "FrontSideOffset";
            public const string FrontSkewAngle = "FrontSkewAngle";
            public const string FrontStation = "FrontStation";
            public const string FrontEndOffset = "FrontEndOffset";
            public const string BackOffsetFromSupportStation = "BackOffsetFromSupportStation";
            public const string BackSkewAngle = "BackSkewAngle";
            public const string BackAzimuth = "BackAzimuth";
            public const string BackSideOffset = "BackSideOffset";
            public const string BackStation = "BackStation";
            public const string BackEndOffset = "BackEndOffset";
        }

        public abstract class OnSupportElement : Element
        {
            static OnSupportElement()
            { }
            protected OnSupportElement() { }

            /// <summary>
            /// The OnSupportElement_ prefix keeps this key distinct from the unprefixed front and
            /// back OffsetFromSupportStation keys in SpannedElement.
            /// </summary>
            public const string OffsetFromSupportStation = "OnSupportElement_OffsetFromSupportStation";
        }

        /// <summary>
        /// Shape dimensions not tied to one element kind. It does not derive from Element, so it
        /// exposes no Station, Name or Side keys.
        /// </summary>
        public abstract class Common
        {
            static Common()
            { }
            protected Common() { }

            public const string BackStation = "BackStation";
            public const string FrontStation = "FrontStation";
            public const string Height = "Height";
            public const string Width = "Width";
            public const string BottomOffset = "BottomOffset";
            public const string TopOffset = "TopOffset";
            public const string LeftOffset = "LeftOffset";
            public const string RightOffset = "RightOffset";
            public const string LeftWidth = "LeftWidth";
            public const string RightWidth = "RightWidth";
            public const string Angle = "Angle";
            public const string SideAngle = "SideAngle";

            public const string BottomAngle = "BottomAngle";
            public const string TopAngle = "TopAngle";
            public const string LeftAngle = "LeftAngle";
            public const string RightAngle = "RightAngle";
            public const string LeftAlignmentOffset = "LeftAlignmentOffset";
            public const string RightAlignmentOffset = "RightAlignmentOffset";
            public const string HorizontalOffset = "HorizontalOffset";
            public const string VerticalOffset = "VerticalOffset";

            /// <summary>
            /// TopHeight here is the same string as DeckWithHaunches.HaunchHeightWithAngle and
            /// Haunch.TopHeight. Anything that keys parameters by this text sees these three as one
            /// symbol.
            /// </summary>
            public const string TopWidth = "TopWidth";
            public const string BottomWidth = "BottomWidth";
            public const string CenterWidth = "CenterWidth";
            public const string TopHeight = "TopHeight";
            public const string TopCenterHeight = "TopCenterHeight";
            public const string BottomCenterHeight = "BottomCenterHeight";
            public const string BottomHeight = "BottomHeight";
            public const string MinHeight = "MinHeight";
            public const string MinWidth = "MinWidth";
        }

        public abstract class Deck : Element
        {
            static Deck()
            { }
            protected Deck() { }

            /// <summary>
            /// The C# name is Height but the key is "Depth", so code using Deck.Height stores or
            /// finds the parameter under "Depth". The remaining members repeat Common's strings.
            /// </summary>
            public const string Height = "Depth";
            public const string LeftAlignmentOffset = "LeftAlignmentOffset";
            public const string RightAlignmentOffset = "RightAlignmentOffset";
            public const string LeftWidth = "LeftWidth";
            public const string RightWidth = "RightWidth";
            public const string LeftAngle = "LeftAngle";
            public const string RightAngle = "RightAngle";
        }

        /// <summary>
        /// BDeckWithHaunches builds its haunch parameters with these keys. The group also inherits
        /// every Deck and Element constant, including Deck's "Depth" mapping for Height.
        /// </summary>
        public class DeckWithHaunches : Deck
        {
            static DeckWithHaunches()
            { }

            public const string HaunchMinHeight = "HaunchMinHeight";
            public const string HaunchWidth = "HaunchWidth";
            public const string HaunchAngle = "HaunchAngle";
            /// <summary>
            /// The key is "TopHeight", not a name derived from HaunchHeightWithAngle.
            /// BDeckWithHaunches yields this parameter only when the deck carries the
            /// AngleAndStraight haunch category, while HaunchAngle is yielded only for AngleOnly.
            /// </summary>
            public const string HaunchHeightWithAngle = "TopHeight";
        }

        /// <summary>
        /// Derives from Support, so Pier exposes Support's and Element's keys alongside these Pier_
        /// ones, even though Support is declared further down.
        /// </summary>
        public abstract class Pier : Support
        {
            static Pier()
            { }
            protected Pier() { }

            public const string Slope = "Pier_Slope";

            public const string Depth = "Pier_Depth";
            /// <summary>
            /// This key hides Support.GroundLevelOffset with a different string.
            /// Pier.GroundLevelOffset is "Pier_GroundLevelOffset" while Support.GroundLevelOffset
            /// is "GroundLevelOffset", so the class used to qualify the name decides which key
            /// results.
            /// </summary>
            public const string GroundLevelOffset = "Pier_GroundLevelOffset";
            public const string Cap_Height = "Pier_Cap_Height";
            public const string WallHeight = "Pier_WallHeight";
            public const string FoundationHeight = "Pier_FoundationHeight";
        }

        /// <summary>
        /// Every Abutment key carries the Abutment_ prefix. This keeps them apart from same-named
        /// keys in other groups, for example Abutment.Depth "Abutment_Depth" versus Pier.Depth
        /// "Pier_Depth".
        /// </summary>
        public abstract class Abutment : Support
        {
            static Abutment()
            { }
            protected Abutment() { }

            #region BackWall
            public const string BackWallLeftSlope = "Abutment_BackWallLeftSlope";
            public const string BackWallRightSlope = "Abutment_BackWallRightSlope";
            public const string BackWallLeftSlopeAngle = "Abutment_BackWallLeftSlopeAngle";
            public const string BackWallRightSlopeAngle = "Abutment_BackWallRightSlopeAngle";
            #endregion

            public const string Depth = "Abutment_Depth";

            public const string BentDistance = "Abutment_BentDistance";
            public const string DeckOffset = "Abutment_DeckOffset";
            public const string BentDepth1 = "Abutment_BentDepth1";
            /// <summary>
            /// The name and the key differ here: BackWallThickness maps to
            /// "Abutment_BackWallDepth".
            /// </summary>
            public const string BackWallThickness = "Abutment_BackWallDepth";
            public const string BearingWallHeight = "Abutment_BearingWallHeight";

            #region WingWall
            public const string WingWallLeft_Angle = "Abutment_WingWallLeft_Angle";
            public const string WingWallRight_Angle = "Abutment_WingWallRight_Angle";
            public const string WingWallHeight = "Abutment_WingWallHeight";
            public const string WingWallLength = "Abutment_WingWallLength";
            public const string WingWallThickness = "Abutment_WingWallThickness";
            public const string WingWallOffsetBottom = "Abutment_WingWallOffsetBottom";
            #endregion

            public const string BackWallWidth = "Abutment_BackWallWidth";
            public const string BackWallHeight = "Abutment_BackWallHeight";
            public const string Slope = "Abutment_Slope";
        }

        /// <summary>
        /// Shared base for Pier and Abutment. Its keys carry no prefix, so they match the
        /// same-named keys in Common and Element.
        /// </summary>
        public abstract class Support : Element
        {
            static Support()
            { }
            protected Support() { }

            public const string RightSlopeAngle = "RightSlopeAngle";
            public const string LeftSlopeAngle = "LeftSlopeAngle";
            public const string LeftSlope = "LeftSlope";
            public const string RightSlope = "RightSlope";
            /// <summary>
            /// Azimuth, SkewAngle and Station redeclare Element's constants with identical text.
            /// Support.Station and Element.Station therefore give the same key.
            /// </summary>
            public const string Azimuth = "Azimuth";
            public const string SkewAngle = "SkewAngle";
            public const string Station = "Station";
            public const string LeftAlignmentOffset = "LeftAlignmentOffset";
            public const string RightAlignmentOffset = "RightAlignmentOffset";
            public const string Width = "Width";
            public const string LeftWidth = "LeftWidth";
            public const string RightWidth = "RightWidth";
            public const string Height = "Height";
            public const string GroundLevelOffset = "GroundLevelOffset";
            public const string GroundLevel = "GroundLevel";
            public const string DisplayGroundLevel = "DisplayGroundLevel";
        }

        /// <summary>
        /// Girder inherits SpannedElement and Element, so Girder.FrontStation and Girder.Station
        /// are both available next to these dimension keys.
        /// </summary>
        public abstract class Girder : SpannedElement
        {
            static Girder()
            { }
            protected Girder() { }

            public const string Height = "Height";
            public const string TopWidth = "TopWidth";
            public const string CenterWidth = "CenterWidth";
            public const string BottomWidth = "BottomWidth";
            public const string TopHeight = "TopHeight";
            public const string BottomHeight = "BottomHeight";
            /// <summary>
            /// GirderEndOffset is a single key here. GirderSet instead carries separate front and
            /// back variants.
            /// </summary>
            public const string GirderEndOffset = "GirderEndOffset";
            public const string TopSlopeHeight = "TopSlopeHeight";
            public const string BottomSlopeHeight = "BottomSlopeHeight";
        }

        /// <summary>
        /// Derives from SpannedElementSet, not from Girder. Per-girder keys such as Height are
        /// therefore not reachable through GirderSet, but the front, back and span spacing keys
        /// are.
        /// </summary>
        public abstract class GirderSet : SpannedElementSet
        {
            static GirderSet()
            { }
            protected GirderSet() { }

            public const string NGirders = "NGirders";
            public const string GirderFrontEndOffset = "GirderFrontEndOffset";
            public const string GirderBackEndOffset = "GirderBackEndOffset";
        }

        /// <summary>
        /// Spacing keys for elements placed on one support: the element distance and the outermost
        /// left and right offsets.
        /// </summary>
        public abstract class OnSupportElementSet
        {
            static OnSupportElementSet()
            { }
            protected OnSupportElementSet() { }

            public const string ElementDistance = "ElementDistance";
            public const string LeftmostElementOffset = "LeftmostElementOffset";
            public const string RightmostElementOffset = "RightmostElementOffset";
        }

        /// <summary>
        /// Front-support, back-support and span variants of the spacing keys, for elements that run
        /// between two supports.
        /// </summary>
        public abstract class SpannedElementSet
        {
            static SpannedElementSet()
            { }
            protected SpannedElementSet() { }

            public const string LeftmostElementOffsetOnFrontSupport = "LeftmostElementOffsetOnFrontSupport";
            public const string RightmostElementOffsetOnFrontSupport = "RightmostElementOffsetOnFrontSupport";
            public const string ElementDistanceOnFrontSupport = "ElementDistanceOnFrontSupport";
            public const string LeftmostElementOffsetOnBackSupport = "LeftmostElementOffsetOnBackSupport";
            public const string RightmostElementOffsetOnBackSupport = "RightmostElementOffsetOnBackSupport";
            public const string ElementDistanceOnBackSupport = "ElementDistanceOnBackSupport";
            public const string ElementDistanceOnSpan = "ElementDistanceOnSpan";
        }

        /// <summary>
        /// Keys for a girder group view. The group does not derive from any other group here, so
        /// only its own five constants are reachable through it.
        /// </summary>
        public abstract class GirderGroupView
        {
            static GirderGroupView()
            { }
            protected GirderGroupView() { }

            public const string LeftmostGirderOffset = "LeftmostGirderOffset";
            public const string RightmostGirderOffset = "RightmostGirderOffset";
            public const string GirderDistanceOnSupport = "GirderDistanceOnSupport";
            public const string PierCapThickness = "PierCapThickness";
            public const string BearingOffsetFromSupportCL = "BearingOffsetFromSupportCL";
        }

        /// <summary>
        /// Every Bearings key carries the Bearings_ prefix, including the ones whose names match
        /// Element keys.
        /// </summary>
        public abstract class Bearings : Element
        {
            static Bearings()
            { }
            protected Bearings() { }

            public const string BearingHeight = "Bearings_BearingHeight";
            public const string BearingWidth = "Bearings_BearingWidth";
            public const string BearingDepth = "Bearings_BearingDepth";
            public const string BearingPedestalDepth1 = "Bearings_BearingPedestalDepth1";
            public const string BearingPedestalDepth2 = "Bearings_BearingPedestalDepth2";
            public const string BearingPedestalHeight1 = "Bearings_BearingPedestalHeight1";
            public const string BearingPedestalHeight2 = "Bearings_BearingPedestalHeight2";
            public const string BearingPedestalHeight3 = "Bearings_BearingPedestalHeight3";
            public const string BearingPedestalHeight4 = "Bearings_BearingPedestalHeight4";
            public const string BearingPedestalWidth1 = "Bearings_BearingPedestalWidth1";
            public const string BearingPedestalWidth2 = "Bearings_BearingPedestalWidth2";
            public const string BearingPedestalWidth = "Bearings_BearingPedestalWidth";
            public const string MinBearingPedestalHeight = "Bearings_MinBearingPedestalHeight";
            /// <summary>
            /// This key hides Element.SkewAngle with a different string. Bearings.SkewAngle is
            /// "Bearings_SkewAngle" while Element.SkewAngle is "SkewAngle".
            /// </summary>
            public const string SkewAngle = "Bearings_SkewAngle";

            // Bearings And Bearing Pedestals
            public const string BearingDistance = "Bearings_BearingDistance";
            /// <summary>
            /// The unsuffixed group and the groups suffixed 1 and 2 each hold the same four kinds
            /// of key: NBearings, leftmost offset, rightmost offset and bearing distance. The digit
            /// selects the side.
            /// </summary>
            public const string NBearings = "Bearings_NBearings";
            public const string LeftmostBearingOffset = "Bearings_LeftmostBearingOffset";
            public const string RightmostBearingOffset = "Bearings_RightmostBearingOffset";

            // Heading Side Pedestals
            public const string NBearings1 = "Bearings_NBearings1";
            public const string LeftmostBearingOffset1 = "Bearings_LeftmostBearingOffset1";
            public const string RightmostBearingOffset1 = "Bearings_RightmostBearingOffset1";
            public const string BearingDistance1 = "Bearings_BearingDistance1";

            // Tailing Side Pedestals
            public const string NBearings2 = "Bearings_NBearings2";
            public const string LeftmostBearingOffset2 = "Bearings_LeftmostBearingOffset2";
            public const string RightmostBearingOffset2 = "Bearings_RightmostBearingOffset2";
            public const string BearingDistance2 = "Bearings_BearingDistance2";
        }

        public abstract class Roadway : Element
        {
            static Roadway()
            { }
            protected Roadway() { }

            /// <summary>
            /// As in Deck, Height is keyed as "Depth". EndOffset is keyed "RoadwayEndOffset", which
            /// keeps it apart from Barrier.EndOffset.
            /// </summary>
            public const string Height = "Depth";
            public const string LeftAlignmentOffset = "LeftAlignmentOffset";
            public const string RightAlignmentOffset = "RightAlignmentOffset";
            public const string LeftWidth = "LeftWidth";
            public const string RightWidth = "RightWidth";
            public const string LeftAngle = "LeftAngle";
            public const string RightAngle = "RightAngle";
            public const string EndOffset = "RoadwayEndOffset";
        }

        /// <summary>
        /// Barrier reuses Common's strings for its dimensions, so Barrier.Height and Common.Height
        /// are the same key "Height".
        /// </summary>
        public abstract class Barrier : Element
        {
            static Barrier()
            { }
            protected Barrier() { }

            public const string Height = "Height";
            public const string Width = "Width";
            public const string TopAngle = "TopAngle";
            public const string BottomAngle = "BottomAngle";
            public const string HorizontalOffset = "HorizontalOffset";
            public const string VerticalOffset = "VerticalOffset";
            /// <summary>
            /// "BarrierEndOffset" differs from Roadway's "RoadwayEndOffset", so the two end offsets
            /// never share a key.
            /// </summary>
            public const string EndOffset = "BarrierEndOffset";
        }

        /// <summary>
        /// Haunch does not derive from Element. Several of its keys match DeckWithHaunches: Width
        /// equals HaunchWidth, MinHeight equals HaunchMinHeight, HaunchAngle is identical, and
        /// TopHeight equals HaunchHeightWithAngle.
        /// </summary>
        public abstract class Haunch
        {
            static Haunch()
            { }
            protected Haunch() { }

            public const string FrontHeight = "FrontHeight";
            public const string BackHeight = "BackHeight";
            /// <summary>
            /// Height here is plain "Height", the same key as Common.Height and Barrier.Height,
            /// unlike Deck.Height, which maps to "Depth".
            /// </summary>
            public const string Height = "Height";
            public const string Width = "HaunchWidth";
            public const string MinHeight = "HaunchMinHeight";
            public const string HaunchAngle = "HaunchAngle";
            public const string TopHeight = "TopHeight";
            /// <summary>
            /// BottomAngle is keyed "HaunchBottomAngle", so it stays distinct from
            /// Common.BottomAngle and Barrier.BottomAngle, which are both "BottomAngle".
            /// </summary>
            public const string BottomAngle = "HaunchBottomAngle";
        }
        #endregion
    }
}
