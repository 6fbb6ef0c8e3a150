/*
 * Builds the geometry of one road cross section at a station for bridge work: its plane, left and
 * right edge points, crossfall slopes and angles, bottom width, azimuth and a signed bottom
 * height. Both public constructors go through CrossSections.Create, which asks the road for a
 * skewed triple of sections and their profile height differences. The private constructors then
 * compute the numbers and, for a nonzero skew, attach front, back and unskewed child sections. The
 * directed methods turn side and top offsets into local or world points, angles and slopes from
 * the stored slopes, and BRoadXyz gathers the bottom and lifted top points of one section.
 */
using REX.Bridges.Common.Bridge;
using RoadDataModel.Common;
using RoadDataModel.Road;
using System;

namespace REX.Bridges.Common.Geometry
{
    public class BCrossSection : BPlane
    {
        #region LOCAL_TYPES

        /// <summary>
        /// Bundles what the private constructors need: the three sections GetCrossSection2 returns
        /// for a skewed station, the same station's unskewed section, the skew angle and one
        /// profile height per section.
        /// </summary>
        protected struct CrossSections
        {
            /// <summary>
            /// Arrays are read by position and need at least three entries: in crossSections index
            /// 1 is the main section, 0 the front and 2 the back, while heights holds main, front,
            /// back in that order.
            /// </summary>
            public CrossSections(RoadDataModel.Road.CrossSection[] crossSections, double skewAngle, RoadDataModel.Road.CrossSection unskewed, double[] heights)
            {
                this.CrossSection = crossSections[1];
                this.Front = crossSections[0];
                this.Back = crossSections[2];
                
                this.Unskewed = unskewed;
                
                this.SkewAngle = skewAngle;

                this.Height = heights[0];
                this.FrontHeight = heights[1];
                this.BackHeight = heights[2];
            }

            public double SkewAngle { get; private set; }
            public RoadDataModel.Road.CrossSection CrossSection { get; private set; }
            public RoadDataModel.Road.CrossSection Front { get; private set; }
            public RoadDataModel.Road.CrossSection Back { get; private set; }
            public RoadDataModel.Road.CrossSection Unskewed { get; private set; }

            public double Height { get; private set; }
            public double FrontHeight { get; private set; }
            public double BackHeight { get; private set; }


            /// <summary>
            /// Queries the road twice, once with the skew to get the triple and once without it to
            /// get the unskewed section, and measures each section's height at its own station.
            /// </summary>
            public static CrossSections Create(double station, double skewAngle, RoadDataModel.Road.RoadPart road)
            {
                // Height is the vertical profile's Z minus the topology profile's Z at the
                // station, e.g. 12.5 and 10.0 give 2.5; a null Z, or a null topology point, counts
                // as 0.
                Func<double, double> getHeight = sta =>
                    {
                        var point = road.GetPointAtLength(sta, road.VerticalProfile);
                        var pointRD = road.GetPointAtLength(sta, road.TopologyProfile);
                        var z1 = point.Z ?? 0;
                        var z2 = pointRD?.Z ?? 0;
                        var difference = z1 - z2;

                        return difference;
                    };

                // The front and back slots may be null; the main slot at index 1 is read without a
                // check.
                var crosses = road.GetCrossSection2(station, skewAngle);

                var cs = road.GetCrossSection2(station);
                var heightMain = getHeight(crosses[1].Sta);
                // A missing front or back section borrows the main height, so heights always has
                // three values.
                var heights = new[]
                                      {
                                          heightMain,
                                          crosses[0] != null ? getHeight(crosses[0].Sta) : heightMain,
                                          crosses[2] != null ? getHeight(crosses[2].Sta) : heightMain
                                      };
                var result = new CrossSections(crosses, skewAngle, cs, heights);
                return result;
            }
        }

        #endregion

        #region FIELDS

        /// <summary>
        /// Angle of the line joining the two outer edges, kept in [-π/2, π/2] by the constructor.
        /// </summary>
        readonly double angleBottom;
        readonly double angleLeft;
        readonly double angleRight;
        readonly double height;
        readonly double widthBottom;
        readonly double leftOffset;
        readonly double rightOffset;
        readonly double azimuth;
        readonly BXyz pointLeft;
        readonly BXyz pointRight;

        /// <summary>
        /// Slopes are stored as ratios, the road's values times 0.01, so 2.5 becomes 0.025.
        /// </summary>
        readonly double leftSlope;
        readonly double rightSlope;

        readonly double m_station;
        double m_skewAngle;
        /// <summary>
        /// Child sections, set only for a skewed section by the CrossSections constructor; the
        /// CrossSection* properties return this section when they are null.
        /// </summary>
        BCrossSection front;
        BCrossSection back;
        BCrossSection unskewed;
        double m_X; // Это значение Height со знаком относительно Напр. границ проезж. части 

        #endregion

        #region CTOR

        /// <summary>
        /// Does not copy crossSection's geometry: it keeps only the station and the skew from Get
        /// and rebuilds everything from the road, so the result gets profile height and skew
        /// children.
        /// </summary>
        public BCrossSection(RoadDataModel.Road.CrossSection crossSection, RoadPart road)
            : this(crossSection.Sta, Get(crossSection), road)
        {
        }

        /// <summary>
        /// Entry for a station and skew angle; CrossSections.Create performs the road queries.
        /// </summary>
        public BCrossSection(double station, double skewAngle, RoadPart road)
            : this(CrossSections.Create(station, skewAngle, road))
        {
        }

        /// <summary>
        /// Computes all stored geometry of one section and leaves the children null, so sections
        /// built only through here, such as the children themselves, have no front, back or
        /// unskewed section of their own.
        /// </summary>
        BCrossSection(RoadDataModel.Road.CrossSection crossSection, double height)
            : base(
                new BXyz(crossSection.CenterPoint),
                Rotate(new BXyz(1, 0, 0), new BXyz(crossSection.TransformationVector)))
        {
            this.m_station = crossSection.Sta;
            // A rotation of π/2 gives skew 0; unlike Get, a rotation of exactly 0 yields -π/2
            // here.
            this.m_skewAngle = crossSection.RotationAngleRad - Math.PI / 2;
            this.height = height;

            this.pointLeft = new BXyz(crossSection.LeftPoint);
            this.leftOffset = crossSection.LeftOffset;
            leftSlope = crossSection.LeftSlope * 0.01;
            angleLeft = Math.Atan(leftSlope);

            // Local edge points: Y is positive to the left and negative to the right, and Z drops
            // by width times slope on each side.
            var p0 = new BXyz(0, crossSection.LeftWidth, -crossSection.LeftWidth * leftSlope);
            this.pointRight = new BXyz(crossSection.RightPoint);
            this.rightOffset = crossSection.RightOffset;
            this.rightSlope = crossSection.RightSlope * 0.01;
            var p1 = new BXyz(0, -crossSection.RightWidth, -crossSection.RightWidth * rightSlope);
            this.angleRight = Math.Atan(rightSlope);

            // Example: widths 3 and 3 with slopes 0.02 left and -0.02 right give pd = (0, 6,
            // -0.12), widthBottom ≈ 6.0012, and atan2(0.12, -6) ≈ 3.1216, which folds to about
            // -0.0200 and flips to angleBottom ≈ 0.0200.
            var pd = p0.Subtract(p1);
            this.widthBottom = pd.Length;
            // Folding by π makes the angle independent of which way pd points, so after the sign
            // flip it equals -atan(pd.Z / pd.Y).
            angleBottom = Math.Atan2(-pd.Z, -pd.Y);
            if (angleBottom > Math.PI / 2)
                angleBottom -= Math.PI;
            else if (angleBottom < -Math.PI / 2)
                angleBottom += Math.PI;
            angleBottom = -angleBottom;

            this.unskewed = this.front = this.back = null;

            // Normal comes from the base plane; the azimuth is the negated plan angle of that
            // normal.
            azimuth = -Math.Atan2(VectorNormal.Y, VectorNormal.X);

            // Signed bottom height: nonzero only when both slopes share a sign, positive when both
            // are positive and negative when both are negative; mixed or zero slopes leave 0.
            bool isLeft = leftSlope > 0 && rightSlope > 0;
            bool inRight = leftSlope < 0 && rightSlope < 0;
            var left = Math.Abs(this.leftOffset * this.leftSlope);
            var right = Math.Abs(this.rightOffset * this.rightSlope);
            this.m_X = 0;
            if (isLeft || inRight)
            {
                var dif = left;
                // Equal edge drops give the drop itself; otherwise the smaller drop plus the share
                // minOffset / (minOffset + maxOffset) of the difference, scaled by
                // cos(angleBottom). Offsets 4 and 3 with slopes 0.02 and 0.04 give drops 0.08 and
                // 0.12, so cos(angleBottom) × (0.08 + 4/7 × 0.04) ≈ cos(angleBottom) × 0.1029.
                if (left != right)
                {
                    double minSlope, maxSlope, minOffset, maxOffset;
                    if (left > right)
                    {
                        minSlope = right;
                        maxSlope = left;
                        minOffset = rightOffset;
                        maxOffset = leftOffset;
                    }
                    else
                    {
                        minSlope = left;
                        maxSlope = right;
                        minOffset = leftOffset;
                        maxOffset = rightOffset;
                    }

                    dif = Math.Cos(angleBottom);
                    dif = dif * (minSlope + (minOffset / (minOffset + maxOffset) * (maxSlope - minSlope)));
                }

                this.m_X = isLeft ? dif : -dif;
            }
        }

        /// <summary>
        /// Only a nonzero skew gets children; front and back are built only where the road returned
        /// them, and the unskewed child reuses the main height.
        /// </summary>
        BCrossSection(CrossSections crossSections)
            : this(crossSections.CrossSection, crossSections.Height)
        {
            if (crossSections.SkewAngle != 0)
            {
                if (crossSections.Back != null)
                    back = new BCrossSection(crossSections.Back, crossSections.BackHeight);
                if (crossSections.Front != null)
                    front = new BCrossSection(crossSections.Front, crossSections.FrontHeight);
                unskewed = new BCrossSection(crossSections.Unskewed, crossSections.Height);
            }
        }
        #endregion

        #region METHODS

        /// <summary>
        /// Skew from a road section's rotation: 0 stays 0, any other value becomes the rotation
        /// minus π/2.
        /// </summary>
        static double Get(RoadDataModel.Road.CrossSection b)
        {
            if (b.RotationAngleRad == 0)
                return 0;

            return b.RotationAngleRad - Math.PI / 2;
        }

        /// <summary>
        /// Calculate height.
        /// </summary>
        /// <returns>
        /// Height
        /// </returns>
        public virtual double GetHeightBottom(double leftAlignmentOffset, double rightAlignmentOffset)
        {

            // Same signed-height rule as the constructor, with each edge distance widened by the
            // given alignment offset; offsets of 0 give the same value as HeightBottom, and mixed
            // slope signs return 0.
            var isLeft = SlopeLeft > 0 && SlopeRight > 0;
            var inRight = SlopeLeft < 0 && SlopeRight < 0;
            var left = DistanceLeft + leftAlignmentOffset;
            var right = DistanceRight + rightAlignmentOffset;
            var leftAbs = Math.Abs(left * SlopeLeft);
            var rightAbs = Math.Abs(right * SlopeRight);

            var result = 0.0;
            if (isLeft || inRight)
            {
                var dif = leftAbs;
                if (leftAbs != rightAbs)
                {
                    double minSlope, maxSlope, minOffset, maxOffset;
                    if (leftAbs > rightAbs)
                    {
                        minSlope = rightAbs;
                        maxSlope = leftAbs;
                        minOffset = right;
                        maxOffset = left;
                    }
                    else
                    {
                        minSlope = leftAbs;
                        maxSlope = rightAbs;
                        minOffset = left;
                        maxOffset = right;
                    }

                    dif = Math.Cos(AngleBottom);
                    dif *= minSlope + (minOffset / (minOffset + maxOffset) * (maxSlope - minSlope));
                }

                result = isLeft ? dif : -dif;
            }

            return result;
        }

        /// <summary>
        /// Wraps this section in BRoadXyz with the top points raised by height.
        /// </summary>
        public BRoadXyz GetRoadXyzs(double height)
        {
            var result = new BRoadXyz(this, height);
            return result;
        }

        #region OVERRIDED

        /// <summary>
        /// Alignment point followed by the skew angle in radians.
        /// </summary>
        public override string ToString()
        {
            return AlignmentPoint.ToString() + "; " + SkewAngle;
        }

        #endregion

        #endregion

        /// <summary>
        /// Corner points of one section: the bottom points are the stored alignment, left and right
        /// points, and the top points are built in the local frame at the edge distances, lowered
        /// by crossfall, raised by height and moved to world coordinates by Transform.
        /// </summary>
        public struct BRoadXyz
        {
            public BRoadXyz(BCrossSection crossSection, double height)
            {
                BottomCenter = crossSection.AlignmentPoint;
                BottomLeft = crossSection.PointLeft;
                BottomRight = crossSection.PointRight;

                var valid = true;
                // With DistanceLeft 3, SlopeLeft 0.02 and height 1 the local top-left point is (0,
                // 3, 0.94).
                this.TopLeft = crossSection.Transform(new BXyz(0, crossSection.DistanceLeft, -crossSection.DistanceLeft * crossSection.SlopeLeft + height));

                this.TopCenter = crossSection.Transform(new BXyz(0, 0, height));
                this.TopRight = crossSection.Transform(new BXyz(0, -crossSection.DistanceRight, -crossSection.DistanceRight * crossSection.SlopeRight + height));

                valid &= Contains(TopLeft);
                valid &= Contains(TopCenter);
                valid &= Contains(TopRight);
            }

            /// <summary>
            /// Tests whether xyz lies on the plane through the three bottom points: a1, b1 and c1
            /// form the plane normal and d1 its constant in determinant form, compared within
            /// BComparer.EqualsLength tolerance. Three collinear bottom points make all
            /// coefficients 0, so every point matches.
            /// </summary>
            public bool Contains(BXyz xyz)
            {
                double x1 = BottomCenter.X;
                double x2 = BottomLeft.X;
                double x3 = BottomRight.X;
                double y1 = BottomCenter.Y;
                double y2 = BottomLeft.Y;
                double y3 = BottomRight.Y;
                double z1 = BottomCenter.Z;
                double z2 = BottomLeft.Z;
                double z3 = BottomRight.Z;
                double a1 = (y1 * (z2 - z3)) + (y2 * (z3 - z1)) + (y3 * (z1 - z2));
                double b1 = (z1 * (x2 - x3)) + (z2 * (x3 - x1)) + (z3 * (x1 - x2));
                double c1 = (x1 * (y2 - y3)) + (x2 * (y3 - y1)) + (x3 * (y1 - y2));
                var d1 = x1 * ((y2 * z3) - (y3 * z2)) + x2 * ((y3 * z1) - (y1 * z3)) +
                              x3 * ((y1 * z2) - (y2 * z1));
                var d2 = (a1 * xyz.X) + (b1 * xyz.Y) + (c1 * xyz.Z);
                var result = BComparer.EqualsLength(d1, d2);
                return result;
            }


            public BXyz BottomCenter { get; private set; }
            public BXyz BottomLeft { get; private set; }
            public BXyz BottomRight { get; private set; }


            public BXyz TopCenter { get; private set; }
            public BXyz TopLeft { get; private set; }
            public BXyz TopRight { get; private set; }
        }

        #region PROPERTIES

        public double AngleBottom
        {
            get { return angleBottom; }
        }
        public double AngleLeft
        {
            get { return angleLeft; }
        }
        public double AngleRight
        {
            get { return angleRight; }
        }
        public double Azimuth
        {
            get { return azimuth; }
        }
        public double Height
        {
            get { return height; }
        }
        public double WidthBottom
        {
            get { return widthBottom; }
        }
        /// <summary>
        /// Edge distances are the road section's LeftOffset and RightOffset, not the widths used
        /// for WidthBottom.
        /// </summary>
        public double DistanceLeft
        {
            get { return leftOffset; }
        }
        public double DistanceRight
        {
            get { return rightOffset; }
        }
        /// <summary>
        /// Origin of the base plane, built from the road section's center point.
        /// </summary>
        public BXyz AlignmentPoint
        {
            get { return Origin; }
        }
        public BXyz PointLeft
        {
            get { return pointLeft; }
        }
        public BXyz PointRight
        {
            get { return pointRight; }
        }
        public double SlopeLeft
        {
            get { return leftSlope; }
        }
        public double SlopeRight
        {
            get { return rightSlope; }
        }
        public double Station
        {
            get { return this.m_station; }
        }

        [Obsolete("Use Station property. This property may be removed.")]
        public double StationOriginal
        {
            get { return this.m_station; }
        }
        public double SkewAngle
        {
            get { return m_skewAngle; }
        }
        public BXyz VectorNormal
        {
            get { return Normal; }
        }

        /// <summary>
        /// Returns this section when no front child exists, so callers always get a section; the
        /// back and unskewed properties work the same way.
        /// </summary>
        public BCrossSection CrossSectionFront
        {
            get { return object.ReferenceEquals(this.front, null) ? this : this.front; }
        }
        public BCrossSection CrossSectionBack
        {
            get { return object.ReferenceEquals(this.back, null) ? this : this.back; }
        }
        public BCrossSection CrossSectionUnskewed
        {
            get { return object.ReferenceEquals(this.unskewed, null) ? this : this.unskewed; }
        }

        /// <summary>
        /// Signed bottom height computed once in the constructor.
        /// </summary>
        public double HeightBottom
        {
            get { return this.m_X; }
        }

        #endregion

        #region DIRECTED_METHODS

        /// <summary>
        /// Local point in the section plane: a positive offset goes left along +Y with SlopeLeft, a
        /// negative one goes right with SlopeRight, and both drop Z by |offset| × slope, e.g.
        /// offsets 2 and -2 with slopes 0.025 give (0, 2, -0.05) and (0, -2, -0.05). An offset
        /// within length tolerance of 0 stays at the origin; topOffset is then added to Z.
        /// </summary>
        public BXyz GetPointYZ(double sideOffset, double topOffset)
        {
            var point = BXyz.Zero;
            if (!BComparer.EqualsLength(sideOffset, 0.0))
            {
                var slope = GetSlope(sideOffset);
                if (sideOffset > 0)
                    point = new BXyz(0, sideOffset, -sideOffset * slope);
                else
                    point = new BXyz(0, sideOffset, sideOffset * slope);
            }

            point = point.Add(new BXyz(0, 0, topOffset));
            return point;
        }
        public BXyz GetPointYZ(double sideOffset)
        {
            var result = GetPointYZ(sideOffset, 0);
            return result;
        }

        /// <summary>
        /// Same offsets laid into the XY plane: X is the negated offset and Y is -|offset| × slope
        /// for that side; Z stays 0 and topOffset does not enter the result.
        /// </summary>
        public BXyz GetPointXY(double sideOffset, double topOffset)
        {
            var point = BXyz.Zero;
            if (!BComparer.EqualsLength(sideOffset, 0.0))
            {
                var slope = GetSlope(sideOffset);
                if (sideOffset > 0)
                    point = new BXyz(-sideOffset, -sideOffset * slope, 0);
                else
                    point = new BXyz(-sideOffset, sideOffset * slope, 0);
            }

            return point;
        }
        public BXyz GetPointXY(double sideOffset)
        {
            var result = GetPointXY(sideOffset, 0);
            return result;
        }

        /// <summary>
        /// World point: the local GetPointYZ result mapped through the base plane's Transform.
        /// </summary>
        public BXyz GetPoint(double sideOffset, double topOffset)
        {
            var result = this.Transform(GetPointYZ(sideOffset, topOffset));
            return result;
        }
        public BXyz GetPoint(double sideOffset)
        {
            var result = GetPoint(sideOffset, 0);
            return result;
        }

        /// <summary>
        /// The left side returns -AngleLeft, the right side AngleRight, and a zero offset
        /// AngleBottom.
        /// </summary>
        public double GetAngle(double sideOffset)
        {
            double result = AngleBottom;
            if (!BComparer.EqualsLength(sideOffset, 0.0))
            {
                if (sideOffset > 0)
                    result = -AngleLeft;
                else
                    result = AngleRight;
            }

            return result;
        }

        /// <summary>
        /// Slope ratio for the side of sideOffset; a zero offset uses tan(AngleBottom), the slope
        /// of the line between both edges.
        /// </summary>
        public double GetSlope(double sideOffset)
        {
            var result = Math.Tan(AngleBottom);
            if (!BComparer.EqualsLength(sideOffset, 0.0))
            {
                if (sideOffset > 0)
                    result = SlopeLeft;
                else
                    result = SlopeRight;
            }

            return result;
        }

        #endregion
    }
}
