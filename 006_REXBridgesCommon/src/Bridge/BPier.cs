using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.Validation;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    [Serializable]
    public class BPier : BSupportWithBearings, IBCreatableElement
    {
        #region [       C O N S T R U C T O R       ]
        /// <summary>
        ///   Initializes a new instance of the <see cref="BPier"/> class.
        /// </summary>
        public BPier(BBridge bridge, double station, bool createBearings) : base(bridge, createBearings)
        {
            Debug.Assert(Bridge != null);

            // Keeps the flag set while the station, location and parameters are being assigned, so
            // the base class can tell setup apart from later user edits. It is cleared only after
            // the bearings are fetched.
            Initializing = true;

            Station = station;
            // The plan location is derived from the station on the road alignment, so Station must
            // be assigned before this line.
            Location = Bridge.RoadWrapper.GetAlignmentPointAtStation(station);

            // Must run before GetBearings so the depth and offsets hold their defaults when the
            // bearings are read.
            CreateParameters();

            GetBearings();
             
            Initializing = false;
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref = "BPier" /> class.
        /// </summary>
        /// <param name = "info">
        ///   The SerializationInfo.
        /// </param>
        /// <param name = "context">
        ///   The StreamingContext.
        /// </param>
        public BPier(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            
        }
        #endregion

        #region [       C I V I L   3 D       ]
        /// <summary>
        /// Creates a new Civil 3D object.
        /// </summary>
        /// <returns>
        /// The Civil 3D object.
        /// </returns>
        protected override IBElementCivil3D NewCivil3D()
        {
            IBElementCivil3D civil3D = new BPierCivil3D(this);
            return civil3D;
        }
        #endregion

        #region [       B E L E M E N T       ]
        #region [       D E F A U L T   V A L U E       ]
        // Default value overwrite
        private static double DefaultDepth = BDefaultValue.Bridge.BPier.DefaultPierDepth;

        private void CreateParameters()
        {
            RightAlignmentOffset = BDefaultValue.Bridge.BSupport.DefaultAlignmentOffset;
            LeftAlignmentOffset = BDefaultValue.Bridge.BSupport.DefaultAlignmentOffset;
            GroundLevelOffset = BDefaultValue.Bridge.BPier.DefaultGroundLevelOffset;

            // Goes through DepthParameter, which writes to BParameter.Empty when the depth
            // parameter is not in Parameters. The value only sticks if the parameter is registered
            // by then.
            Depth = DefaultDepth;
        }
        #endregion
        #region [       O N   C R E A T I N G       ]
        protected override void OnCreating()
        {
            base.OnCreating();

            Preset(BElementCategory.BElement.Type.Pier, BElementCategory.BearingPedestal.Width.NotExtended,
                   BElementCategory.Slope.Sub.NoSlope);
            PresetVisibleTypes(BElementCategory.Slope.Sub.NoSlope.ElementCategoryType);
        }
        #endregion
        #region [       P A R A M E T E R   : :   D E P T H       ]
        /// <summary>
        ///   The PierDepthParameterName.
        /// </summary>
        protected virtual BParameter<IBLength> DepthParameterCore
        {
            get
            {
                if (_depthParameter == null)
                {
                    // PierDepthParameter
                    _depthParameter = new BParameter<IBLength>(this, "Pier_Depth",
                                                               BParameterSymbol.PierDepth,
                                                               "Dimensions");

                    // Depth is exported to the Revit XML but is not refreshed from context. Wall
                    // height, below, is not exported to Revit XML and is hidden, because
                    // CalculateHeight derives it.
                    _depthParameter.RevitXml = true;
                    _depthParameter.RefreshFromContext = false;
                    // Subscribes a no-op handler, so a depth change raises ValueChanged without
                    // any pier-specific reaction here.
                    _depthParameter.ValueChanged += (b, e) => { };
                    // Depth must pass both the maximum-length check and the positive check. Zero
                    // or a negative depth fails validation.
                    _depthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_depthParameter));
                    _depthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_depthParameter));
                }
                return _depthParameter;
            }
        }

        private BParameter<IBLength> _depthParameter;

        /// <summary>
        ///   Gets the PierDepthParameter.
        /// </summary>
        private BParameter<IBLength> DepthParameter
        {
            // Falls back to BParameter.Empty when this element's Parameters does not hold the core
            // parameter. Reads then give the empty parameter's value, and writes do not reach the
            // stored depth.
            get { return (Parameters.Contains(DepthParameterCore)) ? DepthParameterCore : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        ///   Gets/Sets the depth of the pier.
        /// </summary>
        /// <seealso cref="BAbutment.Depth" />
        [Browsable(false)]
        public double Depth
        {
            get { return DepthParameter.Value; }
            set { DepthParameter.Value = value; }
        }
        #endregion
        #region [       P A R A M E T E R   : :   W A L L   H E I G H T       ]
        /// <summary>
        /// The WallHeightParameterName.
        /// </summary>
        protected virtual BParameter<IBLength> WallHeightParameterCore
        {
            get
            {
                if (_wallHeightParameter == null)
                {
                    // PierWallHeightParameter
                    _wallHeightParameter = new BParameter<IBLength>(this, "Pier_WallHeight",
                                                                    BParameterSymbol.WallHeight,
                                                                    "Dimensions");

                    _wallHeightParameter.RevitXml = false;
                    _wallHeightParameter.Visible = false;
                    _wallHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_wallHeightParameter));
                }
                return _wallHeightParameter;
            }
        }

        private BParameter<IBLength> _wallHeightParameter;

        /// <summary>
        /// Gets the WallHeightParameter.
        /// </summary>
        private BParameter<IBLength> WallHeightParameter
        {
            get { return (Parameters.Contains(WallHeightParameterCore)) ? WallHeightParameterCore : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        ///   Gets/Sets the height of the wall.
        /// </summary>
        [Browsable(false)]
        public double WallHeight
        {
            get { return WallHeightParameter.Value; }
            set { WallHeightParameter.Value = value; }
        }
        #endregion
        #region [       P A R A M E T E R   : :   C A P   H E I G H T       ]
        /// <summary>
        /// The CapHeightParameterName.
        /// </summary>
        protected virtual BParameter<IBLength> CapHeightParameterCore
        {
            get
            {
                if (_capHeightParameter == null)
                {
                    // PierCapHeightParameter
                    _capHeightParameter = new BParameter<IBLength>(this, "Pier_Cap_Height",
                                                                    BParameterSymbol.CapHeight,
                                                                    "Dimensions");
                    _capHeightParameter.Visible = false;
                    _capHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_capHeightParameter));
                    // The default cap height is assigned only when the parameter is first created.
                    // Later reads keep whatever value was set since.
                    _capHeightParameter.Value = BDefaultValue.Bridge.BPier.DefaultCapHeight;

                }
                return _capHeightParameter;
            }
        }

        private BParameter<IBLength> _capHeightParameter;

        /// <summary>
        /// Gets the CapHeightParameter.
        /// </summary>
        private BParameter<IBLength> CapHeightParameter
        {
            get { return (Parameters.Contains(CapHeightParameterCore)) ? CapHeightParameterCore : BParameter<IBLength>.Empty; }
        }

        /// <summary>
        ///   Gets/Sets the height of the cap.
        /// </summary>
        [Browsable(false)]
        public double CapHeight
        {
            get { return CapHeightParameter.Value; }
            set { CapHeightParameter.Value = value; }
        }
        #endregion
        #region [       P A R A M E T E R   : :   F O U N D A T I O N   H E I G H T       ]      
        /// <summary>
        /// The FoundationHeightParameterName.
        /// </summary>
        protected virtual BParameter<IBLength> FoundationHeightParameterCore
        {
            get
            {
                if (_foundationHeightParameter == null)
                {
                    // PierFoundationHeightParameter
                    _foundationHeightParameter = new BParameter<IBLength>(this, "Pier_FoundationHeight",
                                                                    BParameterSymbol.PierFoundationHeight,
                                                                    "Dimensions");
                    _foundationHeightParameter.Visible = false;
                    _foundationHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_foundationHeightParameter));
                    // The foundation height default is likewise applied only on lazy creation of
                    // the parameter.
                    _foundationHeightParameter.Value = BDefaultValue.Bridge.BPier.DefaultFoundationHeight;
                }
                return _foundationHeightParameter;
            }
        }

        private BParameter<IBLength> _foundationHeightParameter;

        /// <summary>
        /// Gets the FoundationHeightParameter.
        /// </summary>
        private BParameter<IBLength> FoundationHeightParameter
        {
            get { return (Parameters.Contains(FoundationHeightParameterCore)) ? FoundationHeightParameterCore : BParameter<IBLength>.Empty; }
        }
        #endregion

        #region [       I M P L E M E N T A T I O N       ]
        #region [       I B E L E M E N T       ]
        /// <summary>
        ///   Gets all parameters that this element owns.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter parameter in base.GetParameters())
            {
                yield return parameter;
            }
            // The pier's own parameters follow those of the base class, in the order depth, wall,
            // cap, foundation.
            yield return DepthParameterCore;
            yield return WallHeightParameterCore;
            yield return CapHeightParameterCore;
            yield return FoundationHeightParameterCore;
        }
        #endregion
        #region [       B E L E M E N T   P A R A M E T E R S       ]
        /// <summary>
        ///   Calculates the height and the wall height.
        /// </summary>
        protected override void CalculateHeight()
        {
            // Height must be computed first because the wall height is derived from it. For
            // example, a height of 8.0 with a cap height of 1.5 gives a wall height of 6.5.
            Height = GetHeightForGroundLevel(GroundLevel, GroundLevelOffset);
            // There is no clamp here, so a cap taller than the total height yields a negative wall
            // height.
            WallHeight = Height - CapHeight;
        }
        #endregion
        #region [       B S U P P O R T   W I T H   B E A R I N G S       ]
        /// <summary>
        /// OnValidatingBSupport, to be implemented by subclasses.
        /// </summary>
        /// <param name="errorMessages">
        /// The list of error messages that may occur in the overview.
        /// </param>
        /// <returns>
        /// The BElementMessages.
        /// </returns>
        protected override int OnValidatingBSupport(BElementMessages errorMessages)
        {
            Debug.Assert(Bridge != null);
            Debug.Assert(errorMessages != null);

            // The pier checks are added to the count of messages reported by the base validation.
            int count = base.OnValidatingBSupport(errorMessages);

            // Pedestal Left
            if (CreateBearings)
            {
                string symbol = GetBearings().GetParameterByBridgeName("Bearings_BearingPedestalDepth1").Text;
                // The pier depth must be at least twice each pedestal depth. With pedestal depths
                // of 0.6 and 0.7, the depth must be at least 1.4 to pass both checks. The symbol
                // text plus "*2" is what the message shows as the limit.
                count += BElementValidator2.Compare(this, DepthParameter,
                                                    GetBearings().BearingPedestalDepth1 * 2,
                                                    BParameterComparisonType.GreaterThanOrEqual, null, (symbol + "*2"),
                                                    null, errorMessages);
                symbol = GetBearings().GetParameterByBridgeName("Bearings_BearingPedestalDepth2").Text;
                count += BElementValidator2.Compare(this, DepthParameter,
                                                    GetBearings().BearingPedestalDepth2 * 2,
                                                    BParameterComparisonType.GreaterThanOrEqual, null, (symbol + "*2"),
                                                    null,
                                                    errorMessages);
            }
            return count;
        }
        #endregion
        #region [       B E L E M E N T :   :   S L O P E S       ]
        /// <summary>
        /// inheriteddoc
        /// </summary>
        protected override void OnCalculateLeftSlope()
        {
        }

        /// <summary>
        /// inheriteddoc
        /// </summary>
        protected override void OnCalculateRightSlope()
        {
        }
        #endregion
        #region [       S U P P O R T       ]
        #region [       I B E L E M E N T       ]
        /// <summary>
        /// Gets the name of the support.
        /// </summary>
        public override string Name
        {
            get
            {
                // The name is the localized pier label followed by the station in display format,
                // so piers are told apart by station.
                return REX.Bridges.Common.Resources.Strings.Bridge.ElementName_Pier + " " + BParameter<IBStation>.DisplayFormatValue(Extension, Station);
            }
        }

        /// <summary>
        ///   Gets the Item.
        /// </summary>
        /// <seealso cref = "REX.Bridges.Common.Bridge.BSupport.Index" />
        public override int Index
        {
            get
            {
                // This is the position of the pier in the bridge's pier list. IndexOf gives -1
                // when this pier is not in the list.
                int index = (Bridge as IBridgeWithPiers).Piers.IndexOf(this);  
                return index;
            }
        }
        #endregion
        #region [       R E V I T       ]

        /// <summary>
        /// Creates a new Revit object.
        /// </summary>
        /// <returns>The Revit object.</returns>
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit element = new BPierRevit(this);
            return element;
        }
        #endregion
        #region [       G R A P H I C S       ]
        /// <summary>
        /// Sends the horizontal polyline back to get displayed horizontally.
        /// </summary>
        /// <returns>
        /// A list containing the horizontal polyline representation.
        /// </returns>
        /// <inheritdoc />
        protected virtual IList<BCurve> GetCapCurvesHorizontal()
        {
            // Builds the cap outline as a rectangle in cross-section coordinates. X runs across
            // the depth, centred on the support, and Y runs from LeftWidth to -RightWidth. For
            // example, a depth of 2.0 puts the faces at x = 1.0 and x = -1.0 before the transform.
            BXyz leftLeft = CrossSection.Transform(new BXyz(Depth/2, LeftWidth, 0));
            BXyz leftRight = CrossSection.Transform(new BXyz(Depth/2, -RightWidth, 0));
            BXyz rightLeft = CrossSection.Transform(new BXyz(-Depth/2, LeftWidth, 0));
            BXyz rightRight = CrossSection.Transform(new BXyz(-Depth/2, -RightWidth, 0));

            // The four lines close the loop back to the first corner, which the drawing code needs
            // to fill it as an area.
            var curves = new List<BCurve>
                             {
                                 new BLine(leftLeft, leftRight),
                                 new BLine(leftRight, rightRight),
                                 new BLine(rightRight, rightLeft),
                                 new BLine(rightLeft, leftLeft)
                             }.AsReadOnly();
            return curves;
        }
        /// <summary>
        /// Sends the horizontal polyline back to get displayed horizontally.
        /// </summary>
        /// <returns>
        /// A list containing the horizontal polyline representation.
        /// </returns>
        /// <inheritdoc />
        protected virtual IList<BCurve> GetWallCurvesHorizontal()
        {
            // The pier has no wall outline in plan, so an empty read-only list is returned.
            // Subclasses may override this.
            return Array.AsReadOnly(new BCurve[0]);
        }
        /// <summary>
        /// Sends the horizontal polyline back to get displayed horizontally.
        /// </summary>
        /// <returns>
        /// A list containing the horizontal polyline representation.
        /// </returns>
        /// <inheritdoc />
        protected virtual IList<BCurve> GetFoundationCurvesHorizontal()
        {
            return Array.AsReadOnly(new BCurve[0]);
        }
        /// <summary>
        /// Sends the horizontal polyline back to get displayed horizontally.
        /// </summary>
        /// <returns>
        /// A list containing the horizontal polyline representation.
        /// </returns>
        /// <inheritdoc />
        public override IList<IList<BCurve>> GetCurvesHorizontal()
        {
            // Groups are collected foundation first, then wall, then cap, matching the draw order.
            // Null or empty groups are left out, so the result may hold fewer than three lists.
            var curves = new List<IList<BCurve>>();

            // Foundation
            IList<BCurve> foundationCurves = GetFoundationCurvesHorizontal();
            if (foundationCurves != null && foundationCurves.Count > 0) curves.Add(foundationCurves);

            // Wall
            IList<BCurve> wallCurves = GetWallCurvesHorizontal();
            if (wallCurves != null && wallCurves.Count > 0) curves.Add(wallCurves);

            // Cap
            IList<BCurve> capCurves = GetCapCurvesHorizontal();
            if (capCurves != null && capCurves.Count > 0) curves.Add(capCurves);

            return curves.AsReadOnly(); 
        }
        /// <summary>
        /// DrawCore, to be implemented by subclasses.
        /// </summary>
        /// <param name="graphics">
        /// The graphics where the bridge bsupport should be drawn.
        /// </param>
        /// <param name="size">
        /// The size of the graphics.
        /// </param>
        /// <param name="topLeft">
        /// The location the drawing starts at.
        /// </param>
        /// <param name="bottomRight">
        /// The location the drawing ends at.
        /// </param>
        /// <param name="brush">
        /// The brush used for filling the drawings.
        /// </param>
        /// <param name="pen">
        /// The pen outlining the drawings.
        /// </param>
        protected override void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Drawing runs bottom-up, foundation then wall then cap, so the cap is painted last
            // and stays on top where the outlines overlap.
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);

            // Foundation
            DrawFoundationCore(graphics, size, topLeft, bottomRight, brush, pen);

            // Wall
            DrawWallCore(graphics, size, topLeft, bottomRight, brush, pen);

            // Cap
            DrawCapCore(graphics, size, topLeft, bottomRight, brush, pen);
        }
        /// <summary>
        /// DrawCapCore, to be implemented by subclasses.
        /// </summary>
        /// <param name="graphics">
        /// The graphics where the bridge base should be drawn.
        /// </param>
        /// <param name="size">
        /// The graphics' size.
        /// </param>
        /// <param name="topLeft">
        /// The location the drawing starts at.
        /// </param>
        /// <param name="bottomRight">
        /// The location the drawing ends at.
        /// </param>
        /// <param name="brush">
        /// The brush used for filling the drawings.
        /// </param>
        /// <param name="pen">
        /// The pen outlining the drawings.
        /// </param>
        protected virtual void DrawCapCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Pier
            IList<BCurve> capCurves = GetCapCurvesHorizontal();
            // At least three curves are needed to enclose an area to fill. Null or shorter lists
            // are not drawn.
            if (capCurves != null && capCurves.Count > 2)
            {
                // Convert into GraphicsPath
                GraphicsPath path = capCurves.AsDrawable(size, topLeft, bottomRight);

                // Draw
                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }
        /// <summary>
        /// DrawWallCore, to be implemented by subclasses.
        /// </summary>
        /// <param name="graphics">
        /// The graphics where the bridge base should be drawn.
        /// </param>
        /// <param name="size">
        /// The graphics' size.
        /// </param>
        /// <param name="topLeft">
        /// The location the drawing starts at.
        /// </param>
        /// <param name="bottomRight">
        /// The location the drawing ends at.
        /// </param>
        /// <param name="brush">
        /// The brush used for filling the drawings.
        /// </param>
        /// <param name="pen">
        /// The pen outlining the drawings.
        /// </param>
        protected virtual void DrawWallCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Pier
            IList<BCurve> wallCurves = GetWallCurvesHorizontal();
            if (wallCurves != null && wallCurves.Count > 2)
            {
                // Convert into GraphicsPath
                GraphicsPath path = wallCurves.AsDrawable(size, topLeft, bottomRight);

                // Draw
                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }
        /// <summary>
        /// DrawFoundationCore, to be implemented by subclasses.
        /// </summary>
        /// <param name="graphics">
        /// The graphics where the bridge base should be drawn.
        /// </param>
        /// <param name="size">
        /// The graphics' size.
        /// </param>
        /// <param name="topLeft">
        /// The location the drawing starts at.
        /// </param>
        /// <param name="bottomRight">
        /// The location the drawing ends at.
        /// </param>
        /// <param name="brush">
        /// The brush used for filling the drawings.
        /// </param>
        /// <param name="pen">
        /// The pen outlining the drawings.
        /// </param>
        protected virtual void DrawFoundationCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Pier
            IList<BCurve> foundationCurves = GetFoundationCurvesHorizontal();
            if (foundationCurves != null && foundationCurves.Count > 2)
            {
                // Convert into GraphicsPath
                GraphicsPath path = foundationCurves.AsDrawable(size, topLeft, bottomRight);

                // Draw
                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }
        #endregion
        #region [       T O P O L O G Y       ]
        /// <summary>
        /// Gets the planes.
        /// </summary>
        public override IEnumerable<BPlane> GetPlanes()
        {
            foreach (BPlane plane in base.GetPlanes())
            {
                yield return plane;
            }

            // Front
            BPlane front = CrossVerticalPlane.Move(-Depth / 2, BElementSide.FrontVertical);
            yield return front; 

            // Up
            BPlane up = CrossVerticalPlane.Move(Depth / 2, BElementSide.Vertical); 
            yield return up;

            // Down
            BPlane down = TangentHorizontalPlane.Move(-Height, BElementSide.BottomHorizontal);
            yield return down;

            // Down
            BPlane downBack = TangentHorizontalPlane.Move(-Height + GroundLevelOffset, BElementSide.Horizontal);
            yield return downBack;
        }
        #endregion
        #endregion
        #endregion
        #endregion

        #region [       REVIT/CIVIL+       ]
        protected class BPierRevit : BElementRevit<BPier>
        {
            public BPierRevit(BPier abutment) : base(abutment)
            {
            }

            protected override void UpdateDefaultFamilyPaths()
            {
                // The checks are not exclusive: when several slope categories are present, the
                // later check overwrites the earlier one, so NoSlope takes precedence over
                // OneSlope, which takes precedence over TwoSlopes.
                if (Element.Categories.Contains(BElementCategory.Slope.Sub.TwoSlopes))
                {
                    DefaultBothCore = DefaultPathTwoSlopeOneBent;
                }
                if (Element.Categories.Contains(BElementCategory.Slope.Sub.OneSlope))
                {
                    DefaultBothCore = DefaultPathOneSlopeOneBent;
                }
                if (Element.Categories.Contains(BElementCategory.Slope.Sub.NoSlope))
                {
                    DefaultBothCore = DefaultPierNoSlopeOneBent; 
                }
            }

            #region Default Elements
            // ReSharper disable InconsistentNaming
            private readonly BDefaultPathRevit DefaultPathOneSlopeOneBent = BDefaultPathsRevit.Pier.OneSlopeOneBent;
            private readonly BDefaultPathRevit DefaultPathTwoSlopeOneBent = BDefaultPathsRevit.Pier.TwoSlopesOneBent;
            private readonly BDefaultPathRevit DefaultPierNoSlopeOneBent = BDefaultPathsRevit.Pier.NoSlopeOneBent;
            // ReSharper restore InconsistentNaming
        }
            #endregion

        #region [       C I V I L 3 D       ]
        protected class BPierCivil3D : BElementCivil3D<BPier>
        {
            public BPierCivil3D(BPier element) : base(element)
            {
            }

            public override bool Create()
            {
                // Factory
                BFactoryCivil3D factory = Extension.ExtensionCivil.Factory;

                // The extra widths stay 0.0 unless the superstructure has two slopes.
                double leftWith1 = 0.0;
                double rightWith1 = 0.0; 
                if (Element.Categories.Contains(BElementCategory.Slope.Super.TwoSlopes))
                {
                    // The extra width on each side is the width times the slope. For example, a
                    // left width of 5.0 with a slope of 0.02 gives 0.1.
                    leftWith1 = Element.GetCreateInterfaceValue("LeftWidth") * Element.GetCreateInterfaceValue("LeftSlope");
                    rightWith1 = Element.GetCreateInterfaceValue("RightWidth") * Element.GetCreateInterfaceValue("RightSlope"); 
                }
                
                // Create       
                double leftWith = Element.GetCreateInterfaceValue("LeftWidth");
                double rightWith = Element.GetCreateInterfaceValue("RightWidth");
                double skewAngle = Element.GetCreateValue("SkewAngle");
                
                // Mirror
                if (factory.MirrorSide)
                {
                        double temp = leftWith;
                        leftWith = rightWith;
                        rightWith = temp;
                        temp = leftWith1;
                        leftWith1 = rightWith1;
                        rightWith1 = temp;  
                        skewAngle = -skewAngle; 
                }

                // Create
                var solid = factory.CreatePier(
                    leftWith, rightWith,
                    Element.GetCreateInterfaceValue("Pier_WallHeight"),
                    Element.GetCreateInterfaceValue("Pier_Cap_Height"), Element.GetCreateInterfaceValue("Pier_FoundationHeight"),
                    Element.GetCreateInterfaceValue("Pier_Depth"),
                    leftWith1,
                    rightWith1,
                    skewAngle,
                    ExtensionCivil.AsVector3d(Element.Location),
                    Element.GetCreateValue("Azimuth")
                    ); 

                // A null solid is not added to the bridge entity, and the method still reports
                // true.
                if (solid != null)
                {
                    // Colours the solid with the default pier colour before it is added to the
                    // civil bridge entity.
                    solid.Color = BDefaultValue.Extension.Civil3D.Colors.Pier.AsCivil(); 
                    
                    // Finalize 
                    factory.CivilBridgeEntity.Add(solid); 
                }
                return true;
            }

             public override bool Update()
            {
                return base.Update();
            }

        }
        #endregion
        #endregion
    }
}
