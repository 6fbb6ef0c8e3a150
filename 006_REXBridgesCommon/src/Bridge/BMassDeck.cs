/*
 * Models a bridge deck as a mass element and derives every geometric view of it from the bridge's
 * cross sections and seven lazily created parameters: two alignment offsets, a depth, and hidden
 * left/right angles and widths. The deck category (Flat, ConstantHeight or VariableHeight) is
 * checked on each geometry call and picks the shape: a plan polygon for drawing, a closed section
 * outline, a mid-depth analytical line and analytical points that include one point per bearing in
 * the section. When the category list changes, the matching superelevation slope category is set.
 * A nested Civil 3D wrapper builds one deck profile per cross section, lofts them into a solid and
 * adds it to the bridge entity.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Represents a deck.
    /// </summary>
    [Serializable]
    public class BMassDeck : BMassElement, IBCreatableElement
    {
        /// <summary>
        /// Reads and writes go through the guarded parameter, so when the offset parameter is not
        /// in Parameters, the Empty parameter is used in its place.
        /// </summary>
        public double LeftAlignmentOffset
        {
            get { return LeftAlignmentOffsetParameter.Value; }
            set { LeftAlignmentOffsetParameter.Value = value; }
        }

        public double RightAlignmentOffset
        {
            get { return RightAlignmentOffsetParameter.Value; }
            set { RightAlignmentOffsetParameter.Value = value; }
        }

        #region Parameters

        /// <summary>
        /// Creates the parameter on first access with a default of 0.2, so the parameter object
        /// exists even when it is not registered in Parameters; GetParameters returns this core
        /// instance.
        /// </summary>
        protected BParameter<IBLength> LeftAlignmentOffsetParameterCore
        {
            get
            {
                if (left_alignment_offset == null)
                {
                    left_alignment_offset = new BParameter<IBLength>(this, "LeftAlignmentOffset", BParameterSymbol.LeftAlignmentOffset, "Dimensions");
                    left_alignment_offset.Value = 0.2;
                }

                return left_alignment_offset;
            }
        }

        /// <summary>
        /// Returns the real parameter only when Parameters holds the core instance; otherwise it
        /// returns BParameter&lt;IBLength&gt;.Empty. Callers that read values should use this
        /// guarded form.
        /// </summary>
        protected BParameter<IBLength> LeftAlignmentOffsetParameter
        {
            get
            {
                if (!Parameters.Contains(LeftAlignmentOffsetParameterCore))
                    return BParameter<IBLength>.Empty;

                return LeftAlignmentOffsetParameterCore;
            }
        }

        protected BParameter<IBLength> RightAlignmentOffsetParameterCore
        {
            get
            {
                if (right_alignment_offset == null)
                {
                    right_alignment_offset = new BParameter<IBLength>(this, "RightAlignmentOffset", BParameterSymbol.RightAlignmentOffset, "Dimensions");
                    right_alignment_offset.Value = 0.2;
                }

                return right_alignment_offset;
            }
        }

        protected BParameter<IBLength> RightAlignmentOffsetParameter
        {
            get
            {
                if (!Parameters.Contains(RightAlignmentOffsetParameterCore))
                    return BParameter<IBLength>.Empty;

                return RightAlignmentOffsetParameterCore;
            }
        }

        /// <summary>
        /// The depth parameter (symbol Height, name "Depth") defaults to 0.35, belongs to the cross
        /// section and the Revit XML, and is validated as positive and within the maximum length.
        /// </summary>
        protected BParameter<IBLength> HeightParameterCore
        {
            get
            {
                if (height == null)
                {
                    height = new BParameter<IBLength>(this, "Depth", BParameterSymbol.Height, "Dimensions");
                    height.CrossSection = true;
                    height.RevitXml = true;
                    height.Value = 0.35;
                    height.AddValidationFunction(BParameter<IBLength>.Validations.Positive(height));
                    height.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(height));
                }

                return height;
            }
        }

        /// <summary>
        /// GetHeight reads this guarded form, so a deck whose Parameters lack the depth parameter
        /// gets the Empty parameter's value.
        /// </summary>
        protected BParameter<IBLength> HeightParameter
        {
            get
            {
                if (!Parameters.Contains(HeightParameterCore))
                    return BParameter<IBLength>.Empty;

                return HeightParameterCore;
            }
        }

        /// <summary>
        /// The angle and width parameters are created hidden but still marked for the cross section
        /// and the Revit XML, so they are not shown but are still returned by GetParameters.
        /// </summary>
        protected BParameter<IBAngle> LeftAngleParameterCore
        {
            get
            {
                if (left_angle == null)
                {
                    left_angle = new BParameter<IBAngle>(this, "LeftAngle", BParameterSymbol.LeftAngle, "Dimensions");
                    left_angle.CrossSection = true;
                    left_angle.RevitXml = true;
                    left_angle.Visible = false;
                }

                return left_angle;
            }
        }

        protected BParameter<IBAngle> RightAngleParameterCore
        {
            get
            {
                if (right_angle == null)
                {
                    right_angle = new BParameter<IBAngle>(this, "RightAngle", BParameterSymbol.RightAngle, "Dimensions");
                    right_angle.CrossSection = true;
                    right_angle.RevitXml = true;
                    right_angle.Visible = false;
                }

                return right_angle;
            }
        }

        protected BParameter<IBLength> LeftWidthParameterCore
        {
            get
            {
                if (left_width == null)
                {
                    left_width = new BParameter<IBLength>(this, "LeftWidth", BParameterSymbol.LeftWidth, "Dimensions");
                    left_width.CrossSection = true;
                    left_width.RevitXml = true;
                    left_width.Visible = false;
                }

                return left_width;
            }
        }

        protected BParameter<IBLength> RightWidthParameterCore
        {
            get
            {
                if (right_width == null)
                {
                    right_width = new BParameter<IBLength>(this, "RightWidth", BParameterSymbol.RightWidth, "Dimensions");
                    right_width.CrossSection = true;
                    right_width.RevitXml = true;
                    right_width.Visible = false;
                }

                return right_width;
            }
        }

        #endregion

        private BParameter<IBLength> left_alignment_offset;
        private BParameter<IBLength> right_alignment_offset;
        private BParameter<IBLength> height;
        private BParameter<IBAngle> left_angle;
        private BParameter<IBAngle> right_angle;
        private BParameter<IBLength> left_width;
        private BParameter<IBLength> right_width;

        /// <summary>
        /// The bridge passed here is the one that Index later casts to IBridgeWithDecks.
        /// </summary>
        public BMassDeck(BBridge bridge)
            : base(bridge)
        {
        }

        /// <summary>
        /// Serialization constructor; the parameter fields are not restored here and are rebuilt
        /// lazily by the Core getters.
        /// </summary>
        protected BMassDeck(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// Runs the base setup first, then gives a new deck the two-slope, constant-height and deck
        /// categories, and makes the constant-height deck type family the visible choice.
        /// </summary>
        protected override void OnCreating()
        {
            base.OnCreating();

            Preset(BElementCategory.Slope.Super.TwoSlopes, BElementCategory.Deck.Type.ConstantHeight, BElementCategory.BElement.Type.Deck);
            PresetVisibleTypes(BElementCategory.Deck.Type.ConstantHeight.ElementCategoryType);
        }

        /// <summary>
        /// A deck always spans the full section, so it reports the center side.
        /// </summary>
        protected override BElementSide GetSideCore()
        {
            return BElementSide.Center;
        }

        /// <summary>
        /// Always false for decks, whatever the base class would return.
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Yields the base parameters first, then this deck's seven in a fixed order: left and
        /// right alignment offsets, depth, left angle, left width, right angle, right width. The
        /// Core instances are yielded, so enumerating also creates them.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter parameter in base.GetParameters())
            {
                yield return parameter;
            }

            yield return LeftAlignmentOffsetParameterCore;
            yield return RightAlignmentOffsetParameterCore;
            yield return HeightParameterCore;
            yield return LeftAngleParameterCore;
            yield return LeftWidthParameterCore;
            yield return RightAngleParameterCore;
            yield return RightWidthParameterCore;
        }

        /// <summary>
        /// The index is the deck's position in the bridge's deck list; the cast throws if the
        /// owning bridge does not implement IBridgeWithDecks.
        /// </summary>
        public override int Index
        {
            get
            {
                int index = ((IBridgeWithDecks)Bridge).Decks.IndexOf(this);
                return index;
            }
        }

        /// <summary>
        /// The station is ignored here: the depth is constant along the deck and comes only from
        /// the depth parameter. Overrides may vary it by station.
        /// </summary>
        public virtual double GetHeight(double station)
        {
            return HeightParameter.Value;
        }

        /// <summary>
        /// Kept as a second entry point with the same result as GetHeight.
        /// </summary>
        public virtual double get_Height(double station)
        {
            return GetHeight(station);
        }

        /// <summary>
        /// For a variable-height deck, a negative bottom height of the road cross section at this
        /// station is subtracted, which deepens the deck. Example: depth 0.35 and HeightBottom -0.1
        /// give 0.35 + 0.1 = 0.45. For other categories, or a bottom height of zero or more, the
        /// plain depth is returned.
        /// </summary>
        public virtual double GetHeightMin(double station)
        {
            double height = GetHeight(station);

            if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
            {
                BCrossSection crossSection = Bridge.RoadWrapper.GetCrossSection(station, 0);

                if (crossSection.HeightBottom < 0)
                {
                    height -= crossSection.HeightBottom;
                }
            }

            return height;
        }

        /// <summary>
        /// For a variable-height deck, the bottom height at the center, measured between the two
        /// alignment offsets, is added when it is positive. Example: depth 0.35 and a center bottom
        /// height of 0.15 give 0.5; zero or negative values leave 0.35.
        /// </summary>
        public virtual double GetHeightMax(double station)
        {
            double height = GetHeight(station);

            if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
            {
                BCrossSection crossSection = Bridge.RoadWrapper.GetCrossSection(station, 0);
                double centerHeightBottom = crossSection.GetHeightBottom(LeftAlignmentOffset, RightAlignmentOffset);

                if (centerHeightBottom > 0)
                {
                    height += centerHeightBottom;
                }
            }

            return height;
        }

        protected override IBElementRevit NewRevit()
        {
            IBElementRevit element = new BMassDeckRevit(this);
            return element;
        }

        /// <summary>
        /// The display name comes from the string resources, so it follows the resource culture and
        /// ignores any user-set name.
        /// </summary>
        public override string Name
        {
            get
            {
                string name = Resources.Strings.Bridge.ElementName_Deck;
                return name;
            }
        }

        /// <summary>
        /// After the base handling, any change other than a reset sets the superelevation slope to
        /// match the deck type. The checks run in order, so ConstantHeight wins over Flat, and Flat
        /// over VariableHeight: ConstantHeight gives two slopes, Flat or VariableHeight give one
        /// slope, and a deck with none of them is left unchanged.
        /// </summary>
        protected override void BElementCategoryChangedInternal(ListChangedEventArgs args)
        {
            base.BElementCategoryChangedInternal(args);

            if (args.ListChangedType != ListChangedType.Reset)
            {
                BElementCategory category = args.ListChangedType == ListChangedType.ItemDeleted ? default(BElementCategory) : Categories[args.NewIndex];

                if (Categories.Contains(BElementCategory.Deck.Type.ConstantHeight))
                {
                    Update(BElementCategory.Slope.Super.TwoSlopes);
                    return;
                }

                if (Categories.Contains(BElementCategory.Deck.Type.Flat))
                {
                    Update(BElementCategory.Slope.Super.OneSlope);
                    return;
                }

                if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                {
                    Update(BElementCategory.Slope.Super.OneSlope);
                    return;
                }
            }
        }

        protected override void OnBackSupportChanged()
        {
            base.OnBackSupportChanged();
        }

        protected override void OnFrontSupportChanged()
        {
            base.OnFrontSupportChanged();
        }

        /// <summary>
        /// The getter always returns true, whatever is passed to the setter; the setter only
        /// forwards the value to the base.
        /// </summary>
        public override bool Drawable
        {
            get
            {
                return true;
            }

            set
            {
                base.Drawable = value;
            }
        }

        /// <summary>
        /// Builds a closed plan outline from the edge points of each cross section: the left edge
        /// runs forward, one line crosses the last section, the right edge runs backward and one
        /// line crosses the first section. With n sections this gives 2n lines, e.g. 3 sections
        /// give 2 + 1 + 2 + 1 = 6. No sections give an empty list, and one section gives the same
        /// crossing line twice.
        /// </summary>
        protected virtual IList<BCurve> GetDeckCurvesHorizontal()
        {
            List<BCurve> curves = new List<BCurve>();
            List<BXyz> points_left = new List<BXyz>();
            List<BXyz> points_right = new List<BXyz>();

            double left;
            double right;

            foreach (BCrossSection cs in CrossSections)
            {
                // Each edge lies beyond the section's own width by the alignment offset; left is
                // +Y and right is -Y in the section's local frame before Transform places it in
                // the model.
                left = cs.DistanceLeft + LeftAlignmentOffset;
                right = cs.DistanceRight + RightAlignmentOffset;

                points_left.Add((cs.Transform(new BXyz(0, left, 0))));
                points_right.Add((cs.Transform(new BXyz(0, -right, 0))));
            }

            // Without this early return, the index arithmetic below would read element -1 of an
            // empty list.
            if (points_left.Count == 0)
                return curves.AsReadOnly();
            for (int i = 0; i < points_left.Count - 1; i++)
            {
                curves.Add(new BLine(points_left[i], points_left[i + 1]));
            }

            // Closes the outline at the far end, from the last left point to the last right point.
            curves.Add(new BLine(points_left[points_left.Count - 1], points_right[points_right.Count - 1]));

            // Walks the right edge backwards so the lines stay head to tail around the polygon.
            for (int i = points_right.Count - 1; i > 0; i--)
            {
                curves.Add(new BLine(points_right[i], points_right[i - 1]));
            }

            // Closes the outline at the start section; this line runs left to right, against the
            // loop direction.
            curves.Add(new BLine(points_left[0], points_right[0]));

            return curves.AsReadOnly();
        }

        /// <summary>
        /// Wraps the single deck outline in the outer list, or returns an empty outer list when
        /// there is no outline.
        /// </summary>
        public override IList<IList<BCurve>> GetCurvesHorizontal()
        {
            List<IList<BCurve>> curves = new List<IList<BCurve>>();

            IList<BCurve> deckCurves = GetDeckCurvesHorizontal();

            if (deckCurves != null && deckCurves.Count > 0)
            {
                curves.Add(deckCurves);
            }

            return curves.AsReadOnly();
        }

        /// <summary>
        /// The base drawing is painted first, so the deck fill and border end up on top of it.
        /// </summary>
        protected override void DrawCore(System.Drawing.Graphics graphics, System.Drawing.Size size, BXyz topLeft, BXyz bottomRight, System.Drawing.Brush brush, System.Drawing.Pen pen)
        {
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);
            DrawDeckCore(graphics, size, topLeft, bottomRight, brush, pen);
        }

        /// <summary>
        /// Fills and strokes the plan outline. More than two curves are needed, so at least two
        /// cross sections must exist (2n &gt; 2); with fewer, nothing is drawn.
        /// </summary>
        protected virtual void DrawDeckCore(System.Drawing.Graphics graphics, System.Drawing.Size size, BXyz topLeft, BXyz bottomRight, System.Drawing.Brush brush, System.Drawing.Pen pen)
        {
            IList<BCurve> curves = GetDeckCurvesHorizontal();

            if (curves != null && curves.Count > 2)
            {
                System.Drawing.Drawing2D.GraphicsPath graphicsPath = curves.AsDrawable(size, topLeft, bottomRight);
                graphics.FillPath(brush, graphicsPath);
                graphics.DrawPath(pen, graphicsPath);
            }
        }

        /// <summary>
        /// Builds the closed section outline for one cross section, shaped by category: Flat gives
        /// a four-line rectangle, ConstantHeight a six-line hexagon that follows the section at
        /// both the top and the bottom, and any other category a five-line pentagon whose bottom is
        /// one straight line between the edge bottoms.
        /// </summary>
        private IList<BCurve> MassDeckCurvesVertical(REX.Bridges.Common.Geometry.BCrossSection crossSection)
        {
            List<BCurve> curves = new List<BCurve>();

            if (Categories.Contains(BElementCategory.Deck.Type.Flat))
            {
                double top_offset = Bridge.GetTopOffset(this, crossSection, 0);
                double height = GetHeight(crossSection.Station);

                // Flat decks place both edges at the top offset in the section's local frame, so
                // they stay level instead of following the section crossfall.
                BXyz lb = crossSection.Transform(0, crossSection.DistanceLeft + LeftAlignmentOffset, top_offset);
                BXyz rb = crossSection.Transform(0, -crossSection.DistanceRight - RightAlignmentOffset, top_offset);
                // Despite the "t" suffix, these points are one depth below the edge points.
                BXyz lt = lb.Add(crossSection.TransformedZ(-height));
                BXyz rt = rb.Add(crossSection.TransformedZ(-height));

                curves.Add(new BLine(lt, rt));
                curves.Add(new BLine(rt, rb));
                curves.Add(new BLine(rb, lb));
                curves.Add(new BLine(lb, lt));
            }
            else if (Categories.Contains(BElementCategory.Deck.Type.ConstantHeight))
            {
                // The points come from GetPoint on the section at lateral distances, and are then
                // shifted by TransformedZ, so both top and bottom follow the section profile.
                double top_offset = Bridge.GetTopOffset(this, crossSection, 0);
                double height = GetHeight(crossSection.Station);

                BXyz lb = crossSection.GetPoint(crossSection.DistanceLeft + LeftAlignmentOffset);
                BXyz lbt = lb.Add(crossSection.TransformedZ(top_offset - height));
                BXyz rb = crossSection.GetPoint(-crossSection.DistanceRight - RightAlignmentOffset);
                BXyz rbt = rb.Add(crossSection.TransformedZ(top_offset - height));
                BXyz em = crossSection.GetPoint(0);
                BXyz emt = em.Add(crossSection.TransformedZ(top_offset));
                // Same location as em; one is raised to the top, the other lowered to the bottom,
                // to give the center top and bottom vertices.
                BXyz cb = crossSection.GetPoint(0);
                BXyz cbt = cb.Add(crossSection.TransformedZ(top_offset - height));
                BXyz ltof = crossSection.GetPoint(crossSection.DistanceLeft + LeftAlignmentOffset);
                BXyz lt = ltof.Add(crossSection.TransformedZ(top_offset));
                BXyz rtof = crossSection.GetPoint(-crossSection.DistanceRight - RightAlignmentOffset);
                BXyz rt = rtof.Add(crossSection.TransformedZ(top_offset));

                // The six lines form a head-to-tail loop: left side up, top to the center and on
                // to the right, right side down, then the bottom back through the center to the
                // left.
                curves.Add(new BLine(lbt, lt));
                curves.Add(new BLine(lt, emt));
                curves.Add(new BLine(emt, rt));
                curves.Add(new BLine(rt, rbt));
                curves.Add(new BLine(rbt, cbt));
                curves.Add(new BLine(cbt, lbt));
            }
            else
            {
                // Unlike ConstantHeight, no center bottom point is made, so the bottom runs
                // straight from edge to edge.
                double topOffset = Bridge.GetTopOffset(this, crossSection, 0);
                double height = GetHeight(crossSection.Station);

                BXyz lbtof = crossSection.GetPoint(crossSection.DistanceLeft + LeftAlignmentOffset);
                BXyz lbt = lbtof.Add(crossSection.TransformedZ(topOffset - height));
                BXyz rbtof = crossSection.GetPoint(-crossSection.DistanceRight - RightAlignmentOffset);
                BXyz rbt = rbtof.Add(crossSection.TransformedZ(topOffset - height));
                BXyz emt = crossSection.GetPoint(0).Add(crossSection.TransformedZ(topOffset));
                BXyz ltt = crossSection.GetPoint(crossSection.DistanceLeft + LeftAlignmentOffset).Add(crossSection.TransformedZ(topOffset));
                BXyz rtt = crossSection.GetPoint(-crossSection.DistanceRight - RightAlignmentOffset).Add(crossSection.TransformedZ(topOffset));

                curves.Add(new BLine(lbt, ltt));
                curves.Add(new BLine(ltt, emt));
                curves.Add(new BLine(emt, rtt));
                curves.Add(new BLine(rtt, rbt));
                curves.Add(new BLine(rbt, lbt));
            }
            return curves;
        }

        /// <summary>
        /// Analytical lines sit at mid-depth: each point is lowered by half the depth and then
        /// raised by the top offset. Example: depth 0.35, point Z 10, top offset 0.05 give 10 -
        /// 0.175 + 0.05 = 9.875.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetAnalyticalCurves(BCrossSection crossSection)
        {
            double top_offset = Bridge.GetTopOffset(this, crossSection, 0);
            BXyz zero_point = new BXyz(0, 0, GetHeight(crossSection.Station) / 2);

            // A constant-height deck gets two lines, left to alignment and alignment to right, so
            // the axis can bend at the crown.
            if (Categories.Contains(BElementCategory.Deck.Type.ConstantHeight))
            {
                BXyz p1 = crossSection.PointLeft;
                BXyz p2 = p1.Subtract(zero_point);
                p2 = new BXyz(p2.X, p2.Y, p2.Z + top_offset);

                BXyz p3 = crossSection.AlignmentPoint;
                BXyz p4 = p3.Subtract(zero_point);
                p4 = new BXyz(p4.X, p4.Y, p4.Z + top_offset);

                BXyz p5 = crossSection.PointRight;
                BXyz p6 = p5.Subtract(zero_point);
                p6 = new BXyz(p6.X, p6.Y, p6.Z + top_offset);

                BCurve curve1 = new BLine(p2, p4);
                BAnalyticalCurve analyticalCurve1 = new BAnalyticalCurve(this, curve1, null);

                BCurve curve2 = new BLine(p4, p6);
                BAnalyticalCurve analyticalCurve2 = new BAnalyticalCurve(this, curve2, null);

                return new BAnalyticalCurve[] { analyticalCurve1, analyticalCurve2 };
            }
            else
            {
                // Every other category gets one straight line from the left edge to the right
                // edge; the center point only supplies Z for Flat decks.
                BXyz p3 = crossSection.AlignmentPoint;
                BXyz curveCenter = p3.Subtract(zero_point);
                curveCenter = new BXyz(curveCenter.X, curveCenter.Y, curveCenter.Z + top_offset);

                BXyz p4 = crossSection.PointLeft;
                BXyz curveLeft = p4.Subtract(zero_point);

                BXyz p5 = crossSection.PointRight;
                BXyz curveRight = p5.Subtract(zero_point);

                // Flat decks take their edge Z from the center so the line is level.
                if (Categories.Contains(BElementCategory.Deck.Type.Flat))
                {
                    curveLeft = new BXyz(curveLeft.X, curveLeft.Y, curveCenter.Z);
                    curveRight = new BXyz(curveRight.X, curveRight.Y, curveCenter.Z);
                }
                // Variable-height decks keep their own edge heights plus the top offset. For a
                // deck that is neither Flat nor VariableHeight, the edges get no top offset.
                if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                {
                    curveLeft = new BXyz(curveLeft.X, curveLeft.Y, curveLeft.Z + top_offset);
                    curveRight = new BXyz(curveRight.X, curveRight.Y, curveRight.Z + top_offset);
                }

                BCurve curve = new BLine(curveLeft, curveRight);
                BAnalyticalCurve analyticalCurve = new BAnalyticalCurve(this, curve, null);

                return new BAnalyticalCurve[] { analyticalCurve };
            }
        }

        /// <summary>
        /// Wraps each section outline line from MassDeckCurvesVertical as an analytical curve with
        /// no extra data.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetOutline(BCrossSection crossSection)
        {
            List<BAnalyticalCurve> List = new List<BAnalyticalCurve>();

            foreach (BCurve curve in MassDeckCurvesVertical(crossSection))
            {
                List.Add(new BAnalyticalCurve(this, curve, null));
            }

            return List;
        }

        /// <summary>
        /// Returns left-outer, center and right-outer points at mid-depth, then one point per
        /// bearing in this cross section, placed at the bearing's lateral position. ConstantHeight
        /// follows the section profile at each point; the other branch sets Z by category.
        /// </summary>
        protected override IList<BAnalyticalPoint> GetAnalyticalPoints(BCrossSection crossSection)
        {
            if (Categories.Contains(BElementCategory.Deck.Type.ConstantHeight))
            {
                List<BAnalyticalPoint> List = new List<BAnalyticalPoint>();

                double top_offset = Bridge.GetTopOffset(this, crossSection, 0);
                BXyz zero_point = new BXyz(0, 0, GetHeight(crossSection.Station) / 2);

                BXyz p1 = crossSection.PointLeft;
                BXyz p2 = p1.Subtract(zero_point);
                p2 = new BXyz(p2.X, p2.Y, p2.Z + top_offset);

                BXyz p6 = crossSection.AlignmentPoint;
                BXyz p7 = p6.Subtract(zero_point);
                p7 = new BXyz(p7.X, p7.Y, p7.Z + top_offset);

                BXyz p10 = crossSection.PointRight;
                BXyz p11 = p10.Subtract(zero_point);
                p11 = new BXyz(p11.X, p11.Y, p11.Z + top_offset);

                List.Add(new BAnalyticalPoint(this, p2, BElementSide.LeftOuter, null));
                List.Add(new BAnalyticalPoint(this, p7, BElementSide.Center, null));
                List.Add(new BAnalyticalPoint(this, p11, BElementSide.RightOuter, null));

                // Only the BBearing elements that the bridge reports for this section are used, so
                // sections without bearings give exactly three points.
                List<BBearing> bearings = new List<BBearing>(Bridge.GetElements(crossSection).AsEnumerable<BBearing>());
                foreach (BBearing bearing in bearings)
                {
                    // The bearing location is turned into section-local coordinates; its Y is the
                    // lateral distance, positive to the left.
                    BXyz s = crossSection.TransformBack(bearing.Location);

                    double dL = s.Y;
                    BXyz p16 = crossSection.GetPoint(dL);
                    BXyz p17 = p16.Subtract(zero_point);
                    p17 = new BXyz(p17.X, p17.Y, p17.Z + top_offset);

                    // A bearing exactly on the alignment (Y = 0) is labelled Right.
                    if (dL > 0)
                    {
                        List.Add(new BAnalyticalPoint(this, p17, BElementSide.Left, null));
                    }
                    else
                    {
                        List.Add(new BAnalyticalPoint(this, p17, BElementSide.Right, null));
                    }
                }
                return List;
            }
            else
            {
                // Same three base points as the Flat and VariableHeight analytical line; only the
                // center point gets the top offset before the category adjustments below.
                List<BAnalyticalPoint> List = new List<BAnalyticalPoint>();

                double topOffset = Bridge.GetTopOffset(this, crossSection, 0);
                BXyz zeroPoint = new BXyz(0, 0, GetHeight(crossSection.Station) / 2);

                BXyz alignment = crossSection.AlignmentPoint;
                BXyz centerAlignment = alignment.Subtract(zeroPoint);
                centerAlignment = new BXyz(centerAlignment.X, centerAlignment.Y, centerAlignment.Z + topOffset);

                BXyz left = crossSection.PointLeft;
                BXyz leftOuter = left.Subtract(zeroPoint);

                BXyz right = crossSection.PointRight;
                BXyz rightOuter = right.Subtract(zeroPoint);

                if (Categories.Contains(BElementCategory.Deck.Type.Flat))
                {
                    leftOuter = new BXyz(leftOuter.X, leftOuter.Y, centerAlignment.Z);        // Z from alignment as left and right are raising!
                    rightOuter = new BXyz(rightOuter.X, rightOuter.Y, centerAlignment.Z);
                }
                // The edges get the top offset; the center then takes the right edge's Z, so the
                // three base points share one height.
                if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                {
                    leftOuter = new BXyz(leftOuter.X, leftOuter.Y, leftOuter.Z + topOffset);
                    rightOuter = new BXyz(rightOuter.X, rightOuter.Y, rightOuter.Z + topOffset);
                    centerAlignment = new BXyz(centerAlignment.X, centerAlignment.Y, rightOuter.Z); // Z from right and left point as alignment is raising
                }
                List.Add(new BAnalyticalPoint(this, leftOuter, BElementSide.LeftOuter, null));
                List.Add(new BAnalyticalPoint(this, centerAlignment, BElementSide.Center, null));
                List.Add(new BAnalyticalPoint(this, rightOuter, BElementSide.RightOuter, null));

                List<BBearing> bearings = new List<BBearing>(Bridge.GetElements(crossSection).AsEnumerable<BBearing>());

                foreach (BBearing bearing in bearings)
                {
                    BXyz s = crossSection.TransformBack(bearing.Location);

                    double dL = s.Y;
                    BXyz p16 = crossSection.GetPoint(dL);
                    p16 = p16.Subtract(zeroPoint);

                    // Bearing points copy the height of the nearby base point: the center Z for
                    // Flat, and the Z of the matching edge for VariableHeight. Other categories
                    // keep the section-profile Z at half depth, with no top offset.
                    if (dL > 0)
                    {
                        if (Categories.Contains(BElementCategory.Deck.Type.Flat))
                        {
                            p16 = new BXyz(p16.X, p16.Y, centerAlignment.Z);
                        }
                        if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                        {
                            p16 = new BXyz(p16.X, p16.Y, leftOuter.Z);
                        }
                        List.Add(new BAnalyticalPoint(this, p16, BElementSide.Left, null));
                    }
                    else
                    {
                        if (Categories.Contains(BElementCategory.Deck.Type.Flat))
                        {
                            p16 = new BXyz(p16.X, p16.Y, centerAlignment.Z);
                        }
                        if (Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                        {
                            p16 = new BXyz(p16.X, p16.Y, rightOuter.Z);
                        }
                        List.Add(new BAnalyticalPoint(this, p16, BElementSide.Right, null));
                    }
                }
                return List;
            }
        }
        protected override IBElementCivil3D NewCivil3D()
        {
            IBElementCivil3D civilElement = new BMassDeckCivil3D(this);
            return civilElement;
        }

        /// <summary>
        /// Civil 3D wrapper that turns the deck into a lofted solid in the Civil 3D bridge entity.
        /// </summary>
        protected class BMassDeckCivil3D : BElementCivil3D<BMassDeck>
        {
            public BMassDeckCivil3D(BMassDeck element) : base(element)
            {
            }

            /// <summary>
            /// For each cross section it builds a deck profile entity, lofts all of them into one
            /// solid, disposes the temporary profiles and adds the colored solid to the bridge
            /// entity. It returns true even when no solid is produced.
            /// </summary>
            public override bool Create()
            {
                BFactoryCivil3D Factory = Extension.ExtensionCivil.Factory;
                List<Autodesk.AutoCAD.DatabaseServices.Entity> CrossSections = new List<Autodesk.AutoCAD.DatabaseServices.Entity>();
                Autodesk.AutoCAD.DatabaseServices.Entity cS = null;

                // The offsets are read already in interface units, so only the section-derived
                // lengths below need AsInterfaceLength.
                double LeftAlOffset = Element.GetCreateInterfaceValue("LeftAlignmentOffset");
                double RightAlOffset = Element.GetCreateInterfaceValue("RightAlignmentOffset");
                
                foreach (REX.Bridges.Common.Geometry.BCrossSection crossSection in Element.CrossSections)
                {
                    // Depth, edge distances and top offset are all converted to interface units,
                    // so the factory gets values in one unit system. Each edge distance is the
                    // section half-width plus its alignment offset.
                    double height = Extension.UnitsBridge.AsInterfaceLength(Element.GetHeight(crossSection.Station));
                    double left_dist = LeftAlOffset + Extension.UnitsBridge.AsInterfaceLength(crossSection.DistanceLeft);
                    double right_dist = RightAlOffset + Extension.UnitsBridge.AsInterfaceLength(crossSection.DistanceRight);
                    double top_offset = Extension.UnitsBridge.AsInterfaceLength(Element.Bridge.GetTopOffset(Element,crossSection.Station));

                    // The section rotations are copied into an AutoCAD Point3d for the factory
                    // call.
                    BXyz bXyz = crossSection.Rotations;
                    Point3d rotations = new Point3d(bXyz.X, crossSection.Rotations.Y, crossSection.Rotations.Z);

                    bool Created = false;
                    BFactoryCivil3D.DeckType deck_type = BFactoryCivil3D.DeckType.None;
                    double slope_left = crossSection.SlopeLeft;
                    double slope_right = crossSection.SlopeRight;

                    // The deck type is chosen in order ConstantHeight, VariableHeight, Flat,
                    // matching the precedence used elsewhere in this class; the first two keep the
                    // section's own slopes.
                    if (Element.Categories.Contains(BElementCategory.Deck.Type.ConstantHeight))
                    {
                        Created = true;
                        deck_type = Bridges.Common.Extension.Civil3D.BFactoryCivil3D.DeckType.ConstantHeight;
                    }

                    else if (Element.Categories.Contains(BElementCategory.Deck.Type.VariableHeight))
                    {
                        Created = true;
                        deck_type = Bridges.Common.Extension.Civil3D.BFactoryCivil3D.DeckType.InconstHeight;
                    }

                    else if (Element.Categories.Contains(BElementCategory.Deck.Type.Flat))
                    {
                        Created = true;
                        // Flat decks replace the road slopes with the tangent of the bottom angle,
                        // with opposite signs for the two sides. Example: AngleBottom 0.02 rad
                        // gives about 0.02 on the left and -0.02 on the right.
                        double z = Math.Tan(crossSection.AngleBottom);
                        slope_left = z;
                        slope_right = -z;
                        deck_type = Bridges.Common.Extension.Civil3D.BFactoryCivil3D.DeckType.Flat_UsedOnlySlopeRight;
                    }

                    if (Created)
                    {
                        cS = Factory.CreateCrossSectionForDeck(left_dist, slope_left,
                                                               right_dist, slope_right,
                                                               height, top_offset, rotations, ExtensionCivil.AsVector3d(crossSection.AlignmentPoint), deck_type);

                    }
                    if (cS != null)
                    {
                        CrossSections.Add(cS);
                    }
                }

                // The solid is lofted before the profiles are disposed, since the factory needs
                // them.
                Autodesk.AutoCAD.DatabaseServices.Solid3d solid = Factory.SolidFromCrossSection(CrossSections);

                // The profile entities exist only to build the solid and are disposed here.
                foreach (Autodesk.AutoCAD.DatabaseServices.Entity c in CrossSections)
                {
                    c.Dispose();
                }
                CrossSections.Clear();

                // A null solid is skipped, so nothing is added to the bridge entity, but Create
                // still returns true.
                if (solid != null)
                {
                    solid.Color = BDefaultValue.Extension.Civil3D.Colors.Deck.AsCivil();
                    Factory.CivilBridgeEntity.Add(solid);
                }

                return true;
            }

            /// <summary>
            /// Adds nothing; Update behaves exactly as in the base class.
            /// </summary>
            public override bool Update()
            {
                return base.Update();
            }
        }
    }
}
