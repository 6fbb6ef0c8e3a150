/*
 * Holds one road cross section at a station: left and right widths stored as absolute values, side
 * slopes in percent, a vertical profile line offset, and the computed center, edge and bottom
 * points. Width and slope setters skip changes within tolerance and, when a PropertyChanged
 * listener is attached, mark the section modified before raising the event. FindLeftAndRightPoint
 * needs CenterPoint, with its HorizontalSegment, already set; it shifts the center by PglOffset
 * and places the edges using the owning road part's alignment points. SetAppropriateWidthAndSlopes
 * fills the values from a station-sorted collection, and ordering and equality go by station.
 */
using System;
using System.ComponentModel;
using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Curves.Vertical;
using RoadDataModel.Exceptions;

namespace RoadDataModel.Road
{
    /// <summary>
    /// Class hodling information about a single cross section of a road.
    /// </summary>
    [Serializable]
    public class CrossSection : INotifyPropertyChanged, IComparable<CrossSection>, IEquatable<CrossSection>
    {
        /* Valid cross section types */
        public enum CSType {oryginal = 0, generated = 1, bridgeStart, bridgeEnd, modified, added}
        /// <summary>
        /// Starts as oryginal and is switched to modified by RaisePropertyChanged, but only while a
        /// PropertyChanged listener exists; constructors and Clone write fields directly and never
        /// change it that way.
        /// </summary>
        [Browsable(false)]
       private CSType _type = CSType.oryginal;
        private bool _IsInCenter = false;
        /// <summary>
        /// Names passed to PropertyChanged. LeftOffset and LeftWidth both raise LeftWidthProperty,
        /// and DisplayLeftSlope raises LeftSlopeProperty, so a listener cannot tell these paired
        /// properties apart.
        /// </summary>
        public const string LeftSlopeProperty = "LeftSlope";
        public const string RightSlopeProperty = "RightSlope";
        public const string LeftWidthProperty = "LeftWidth";
        public const string RightWidthProperty = "RightWidth";
        /// <summary>
        /// Initializes a new instance of the <see cref="CrossSection"/> class.
        /// </summary>
        /// <param name="sta">Cross sections station .</param>
        /// <param name="leftOffset">Left side width (half of cross section width if left and right sides are equal).</param>
        /// <param name="rightOffset">Right side width (half of cross section width if left and right sides are equal).</param>
        /// <param name="leftSlope">Left side slope in percents.</param>
        /// <param name="rightSlope">Right side slope in percents.</param>
        /// <param name="pglOffset">Vertical profile line offset.</param>
        public CrossSection(double sta, double leftOffset, double rightOffset, double leftSlope, double rightSlope ,double pglOffset) : this(sta, leftOffset, rightOffset, leftSlope, rightSlope, pglOffset, String.Empty)
        {
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="CrossSection"/> class.
        /// </summary>
        /// <param name="sta">Cross sections station .</param>
        /// <param name="leftOffset">Left side width (half of cross section width if left and right sides are equal).</param>
        /// <param name="rightOffset">Right side width (half of cross section width if left and right sides are equal).</param>
        /// <param name="leftSlope">Left side slope in percents.</param>
        /// <param name="rightSlope">Right side slope in percents.</param>
        /// <param name="pglOffset">Vertical profile line offset.</param>
        /// <param name="staName">Name of this station.</param>
        public CrossSection(double sta, double leftOffset, double rightOffset, double leftSlope, double rightSlope, double pglOffset, string staName)
        {
            // Fields are written directly, so construction raises no PropertyChanged and leaves
            // Type at oryginal. Widths are made non-negative, so a leftOffset of -3.5 is stored as
            // 3.5, while slopes keep their sign.
            this.Sta = sta;
            this.m_LeftWidth = Math.Abs(leftOffset);
            this.m_RightWidth = Math.Abs(rightOffset);
            this.m_LeftSlope = leftSlope;
            this.m_RightSlope = rightSlope;
            this.StaName = staName;
            this.m_PglOffset = pglOffset;
        }

        /// <summary>
        /// Defaults used by the parameterless and parent-only constructors; the full constructor
        /// overwrites them, since field initializers run before its body.
        /// </summary>
        private double m_RightWidth = Constants.DefaultLineWidth;
        private double m_LeftWidth = Constants.DefaultLineWidth;
        private double m_RightSlope = Constants.DefaultLineSlope;
        private double m_LeftSlope = Constants.DefaultLineSlope;
        /// <summary>
        /// Initializes a new instance of the <see cref="CrossSection"/> class.
        /// </summary>
        public CrossSection()
        {
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="CrossSection"/> class.
        /// </summary>
        /// <param name="parentAlignment">Alignment it belongs to.</param>
        public CrossSection(Alignment parentAlignment)
        {
            // Only the parent is set: the station is 0, widths and slopes keep their defaults, and
            // StaName stays null.
            m_parentAlignment = parentAlignment;
            
        }

        private double m_Sta;
        /// <summary>
        /// Cross sections station.
        /// </summary>
        /// <returns></returns>
        public double Sta
        {
            get { return m_Sta; }
            set { m_Sta = value;}
        }

        public string StaName
        {
            get { return m_StaName; }
            set { m_StaName = value; }
        }

        /// <summary>
        /// Gets or sets the parent alignment - to which an alignment is related.
        /// </summary>
        /// <value>The parent alignment.</value>
        public Alignment ParentAlignment
        {
            get { return m_parentAlignment; }
            set { m_parentAlignment = value; }
        }

        /// <summary>
        /// Assigned to every section at once by CrossSectionCollection.SetMemberOf.
        /// </summary>
        private  AlignmentPart m_memberOf;
        

        public AlignmentPart MemberOf
        {
            get { return m_memberOf; }
            set { m_memberOf = value; }
        }
        /// <summary>
        /// Gets or sets the rotation angle in radians.
        /// </summary>
        /// <value>The rotation angle in radians.</value>
        public double RotationAngleRad
        {
            get { return m_rotationAngleRad; }
            set { m_rotationAngleRad = value; }
        }
        private double m_rotationAngleRad;

        /// <summary>
        /// Gets or sets the type of the cross section.
        /// </summary>
        /// <value>The type.</value>
        public CSType Type
        {
            get { return _type; }
            set { _type = value; }
        }
        public SpaceXYZ.PointCodeEnum CenterPointCode
        {
            // Requires CenterPoint to be set; reading this with no center point throws
            // NullReferenceException.
            get { return this.CenterPoint.Code; }
        }
        #region Properties
        /// <summary>
        /// Gets or sets the right offset.
        /// </summary>
        /// <value>The right offset.</value>
        public double RightOffset
        {
            get
            {
                return m_RightWidth;
            }
            set
            {
                // The change is detected against the incoming value, and then its absolute value
                // is stored, so a width never becomes negative through this setter.
                if (Math.Abs(this.m_RightWidth - value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_RightWidth = Math.Abs(value);
                    this.RaisePropertyChanged(RightWidthProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the left offset.
        /// </summary>
        /// <value>The left offset.</value>
        public double LeftOffset
        {
            get
            {
                return m_LeftWidth;
            }
            set
            {

                if (Math.Abs(this.m_LeftWidth - value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_LeftWidth = Math.Abs(value);
                    this.RaisePropertyChanged(LeftWidthProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the right slope.
        /// </summary>
        /// <value>The right slope.</value>
        public double RightSlope
        {
            get
            {
                return m_RightSlope;
            }
            set
            {
                // Slopes are stored signed; a change smaller than
                // DeltaInDoubleComparsionDoublePrecision is ignored and raises nothing.
                if (Math.Abs(this.m_RightSlope - value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_RightSlope = value;
                    this.RaisePropertyChanged(RightSlopeProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the left slope.
        /// </summary>
        /// <value>The left slope.</value>
        public double LeftSlope
        {
            get
            {
                return m_LeftSlope;
            }
            set
            {
                if (Math.Abs(this.m_LeftSlope - value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_LeftSlope = value;
                    this.RaisePropertyChanged(LeftSlopeProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the right slope used in display.
        /// </summary>
        /// <value>The right slope.</value>
        public double DisplayRightSlope
        {
            get
            {
                // The display value is the stored slope negated: a RightSlope of 2 shows as -2,
                // and setting DisplayRightSlope to -3 stores 3.
                return -m_RightSlope;
            }
            set
            {
                // m_RightSlope + value is the difference between the current slope and the new
                // stored slope, -value.
                if (Math.Abs(this.m_RightSlope + value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_RightSlope = -value;
                    this.RaisePropertyChanged(RightSlopeProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the left slope used in display.
        /// </summary>
        /// <value>The left slope.</value>
        public double DisplayLeftSlope
        {
            get
            {
                return -m_LeftSlope;
            }
            set
            {
                if (Math.Abs(this.m_LeftSlope + value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_LeftSlope = -value;
                    this.RaisePropertyChanged(LeftSlopeProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the PGL offset.
        /// </summary>
        /// <value>The PGL offset.</value>
        public double PglOffset
        {
            // Set without change notification and without marking the section modified, unlike the
            // widths and slopes.
            get { return m_PglOffset; }
            set { m_PglOffset = value; }
        }
        /// <summary>
        /// Gets or sets the width in left direction from Vertical Geomety Line.
        /// Calls LeftOffset.
        /// </summary>
        /// <value>The left width.</value>
        public double LeftWidth
        {
            // Reading goes through LeftOffset, but writing sets the field directly and raises the
            // change under LeftWidthProperty.
            get
            {
                return this.LeftOffset;
            }
            set
            {
                if (Math.Abs(this.m_LeftWidth - value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_LeftWidth = Math.Abs(value);
                    this.RaisePropertyChanged(LeftWidthProperty);
                }
            }
        }
        /// <summary>
        /// Gets or sets the width in right direction from Vertical Geomety Line.
        /// Calls RightOffset.
        /// </summary>
        /// <value>The right width.</value>
        public double RightWidth
        {
            get
            {

                return this.RightOffset;
            }
            set
            {
                if (Math.Abs(this.m_RightWidth - value) > Constants.DeltaInDoubleComparsionDoublePrecision)
                {
                    this.m_RightWidth = Math.Abs(value);
                    this.RaisePropertyChanged(RightWidthProperty);
                }
            }
        }
        /// <summary>
        /// Gets the width of a cross section.
        /// </summary>
        /// <value>The width of the section.</value>
        public double Width
        {
            get
            {
                // Total width; for example, 3.5 on the left plus 4 on the right gives 7.5.
                return RightOffset + LeftOffset;
            }
        }
        private SpaceXYZ _CenterPoint;
        /// <summary>
        /// Gets or sets the center point.
        /// </summary>
        /// <value>The center point (on the road's surface).</value>
        public SpaceXYZ CenterPoint
        {
            get { return _CenterPoint; }
            set { _CenterPoint = value; }
        }

        /// <summary>
        /// Set by FindLeftAndRightPointL as a copy of the shifted center, lowered by 1 in Z; its
        /// presence is part of the cache check in FindLeftAndRightPoint.
        /// </summary>
        private SpaceXYZ m_BottomPoint  = null;

        public SpaceXYZ BottomPoint
        {
            get { return m_BottomPoint; }
            set { m_BottomPoint = value; }
        }

        private SpaceXYZ m_TransformationVector;

        public SpaceXYZ TransformationVector
        {
            get { return m_TransformationVector; }
            set { m_TransformationVector = value; }
        }

        private SpaceXYZ _LeftPoint = null;
        /// <summary>
        /// Gets or sets the left point (edge).
        /// </summary>
        /// <value>The left point.</value>
        public SpaceXYZ LeftPoint
        {
            get { return _LeftPoint; }
            set { _LeftPoint = value; }
        }
        private SpaceXYZ _RightPoint = null;
        /// <summary>
        /// Gets or sets the right point (edge).
        /// </summary>
        /// <value>The right point.</value>
        public SpaceXYZ RightPoint
        {
            get { return _RightPoint; }
            set { _RightPoint = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is in center.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is in center; otherwise, <c>false</c>.
        /// </value>
        public bool IsInCenter
        {
            get { return _IsInCenter; }
            set { _IsInCenter = value; }
        }
        /// <summary>
        /// Verifies edges.
        /// </summary>
        /// <returns>False if any of the widths or slopes equals -1. True otherwise.</returns>
        public bool VerifyEdges()
        {
            // Each side's width and slope is compared exactly with -1, and any match makes the
            // result false.
            bool ret = true;
            ret &= !(m_RightWidth == -1);
            ret &= !(m_LeftWidth == -1);
            ret &= !(m_RightSlope == -1);
            ret &= !(m_LeftSlope == -1);
            return ret;
        }
        #endregion
        /// <summary>
        /// Finds the left and right point.
        /// </summary>
        /// <param name="roadPart">The road part.</param>
        /// <exception cref="RoadOperationException">Center point for crosssection is not set</exception>
        public void FindLeftAndRightPoint(RoadPart roadPart)
        {
            // Results are cached: once both edges and the bottom point exist, nothing is
            // recomputed, so CenterPoint is not shifted by PglOffset a second time. Clearing any
            // of the three forces a full recomputation, which moves the already shifted center
            // again.
            if (this.LeftPoint != null && this.RightPoint != null && this.BottomPoint!= null)
                return;
            // The edge points are written straight into the backing fields through the out
            // parameters.
            FindLeftAndRightPointL(out _LeftPoint, out _RightPoint,roadPart);
        }

        /// <summary>
        /// Finds the left and right point.
        /// </summary>
        /// <param name="leftPoint">The left point.</param>
        /// <param name="rightPoint">The right point.</param>
        /// <param name="p">The p.</param>
        /// <exception cref="RoadOperationException">Center point for crosssection is not set</exception>
        private void FindLeftAndRightPointL(out SpaceXYZ leftPoint, out SpaceXYZ rightPoint,RoadPart p)
        {
            if (this.CenterPoint == null)
                throw new RoadOperationException("Center point for crosssection is not set");
            // Rounded before the exact == comparisons of X and Y below.
            GeomUtility.RoundPoint(this.CenterPoint);
            CrossSectionCollection csCollection = p.FullCrossSections;
            IHorizontalElement ele = this.CenterPoint.HorizontalSegment;
            // The element's tangent parameters and their negation, rounded to DoubleRoundValue,
            // give two opposite vectors that become the final left and right directions. The
            // branches below only decide which of the two points to the right.
            double[] tangentParams = ele.GetTangentParameters(this.CenterPoint);
            SpaceXYZ[] tangentVectors = new SpaceXYZ[2];
            tangentVectors[0] = new SpaceXYZ(Math.Round(tangentParams[0], Constants.DoubleRoundValue), Math.Round(tangentParams[1], Constants.DoubleRoundValue), 0.0);
            tangentVectors[1] = new SpaceXYZ(Math.Round((-tangentParams[0]),Constants.DoubleRoundValue), Math.Round(-tangentParams[1], Constants.DoubleRoundValue), 0.0);
            SpaceXYZ[] perpendicularVectors = new SpaceXYZ[2];
            SpaceXYZ negativeDef= null;
            SpaceXYZ posiitveDef= null;
            //NOTE:we try make a vector to next or previous cross section
            int curIndex = csCollection.IndexOf(this);
            int csCount = csCollection.Count;
            if (curIndex < (csCount - 1))
            {
                CrossSection nextCs = csCollection[curIndex + 1];
                SpaceXYZ nextSta = p.GetPointAtLength(this.Sta + 0.05, p.VerticalProfile);
                GeomUtility.RoundPoint(nextSta);
                // The helper line runs from the center to the point 0.05 ahead. Its two opposite
                // vectors are rounded like the tangent vectors, so they can be compared exactly.
                HorizontalLine nextLine = new HorizontalLine(this.CenterPoint, nextSta, 0);
                double[] parameters = nextLine.GetTangentParameters(this.CenterPoint);
                perpendicularVectors[0] = new SpaceXYZ(Math.Round(parameters[0], Constants.DoubleRoundValue), Math.Round(parameters[1], Constants.DoubleRoundValue), 0.0);
                perpendicularVectors[1] = new SpaceXYZ(Math.Round((-parameters[0]), Constants.DoubleRoundValue), Math.Round((-parameters[1]), Constants.DoubleRoundValue), 0.0);
                // The two candidate vectors are negatives of each other, so comparing their X or Y
                // picks one by sign, and their Y values are equal only when both Y components are
                // zero. Here the next point is straight north or south: to the south, negativeDef
                // is the vector with the smaller X; otherwise it is the one with the larger X.
                if (this.CenterPoint.X == nextSta.X)
                {
                    if (this.CenterPoint.Y > nextSta.Y)
                    {
                        if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                        {
                            negativeDef = perpendicularVectors[1];
                            posiitveDef = perpendicularVectors[0];
                        }
                        else
                        {
                            negativeDef = perpendicularVectors[0];
                            posiitveDef = perpendicularVectors[1];
                        }
                    }
                    else
                    {
                        if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                        {
                            negativeDef = perpendicularVectors[0];
                            posiitveDef = perpendicularVectors[1];
                        }
                        else
                        {
                            negativeDef = perpendicularVectors[1];
                            posiitveDef = perpendicularVectors[0];
                        }
                    }
                }
                else
                {
                    // The next point is to the east.
                    if (this.CenterPoint.X < nextSta.X)
                    {
                        // With zero Y components, a next point to the north takes the larger-X
                        // vector as negativeDef; otherwise the smaller-X vector is taken.
                        if (perpendicularVectors[0].Y == perpendicularVectors[1].Y)
                        {
                            if (this.CenterPoint.Y < nextSta.Y)
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                            }
                            else
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                            }
                        }
                        else
                        {
                            // With non-zero Y components, eastward travel takes the smaller-Y
                            // vector as negativeDef.
                            if (perpendicularVectors[0].Y > perpendicularVectors[1].Y)
                            {
                                negativeDef = perpendicularVectors[1];
                                posiitveDef = perpendicularVectors[0];
                            }
                            else
                            {
                                negativeDef = perpendicularVectors[0];
                                posiitveDef = perpendicularVectors[1];
                            }
                        }
                    }
                    else
                    {
                        // The next point is to the west; zero Y components follow the same
                        // north/south rule as the eastern case.
                        if (perpendicularVectors[0].Y == perpendicularVectors[1].Y)
                        {
                            if (this.CenterPoint.Y < nextSta.Y)
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                            }
                            else
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                            }
                        }
                        else
                        {
                            // With non-zero Y components, westward travel takes the larger-Y
                            // vector as negativeDef.
                            if (perpendicularVectors[0].Y > perpendicularVectors[1].Y)
                            {
                                negativeDef = perpendicularVectors[0];
                                posiitveDef = perpendicularVectors[1];
                            }
                            else
                            {
                                negativeDef = perpendicularVectors[1];
                                posiitveDef = perpendicularVectors[0];
                            }
                        }
                    }
                }

            }
            else
            {
                // Last section: the helper line runs from the center to the point 0.05 behind, and
                // the cases below are chosen by where that previous point lies.
                SpaceXYZ prevSta = p.GetPointAtLength(this.Sta - 0.05, p.VerticalProfile);
                HorizontalLine prevLine = new HorizontalLine(this.CenterPoint, prevSta, 0);
                double[] parameters = prevLine.GetTangentParameters(this.CenterPoint);
                perpendicularVectors[0] = new SpaceXYZ(Math.Round(parameters[0], Constants.DoubleRoundValue), Math.Round(parameters[1], Constants.DoubleRoundValue), 0.0);
                perpendicularVectors[1] = new SpaceXYZ(Math.Round((-parameters[0]), Constants.DoubleRoundValue), Math.Round(-parameters[1], Constants.DoubleRoundValue), 0.0);
                GeomUtility.RoundPoint(prevSta);

                // The previous point is straight south of the center, so negativeDef is the
                // larger-X vector.
                if (this.CenterPoint.X == prevSta.X)
                {
                    if (this.CenterPoint.Y > prevSta.Y)
                    {
                        if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                        {
                            negativeDef = perpendicularVectors[0];
                            posiitveDef = perpendicularVectors[1];
                        }
                        else
                        {
                            negativeDef = perpendicularVectors[1];
                            posiitveDef = perpendicularVectors[0];
                        }
                    }
                    else
                    {
                        // The previous point is north of, or level with, the center. negativeDef
                        // is the smaller-X vector, except when the Y components are zero and both
                        // points coincide; then the larger-X vector is taken.
                        if (perpendicularVectors[0].Y == perpendicularVectors[1].Y)
                        {
                            if (this.CenterPoint.Y < prevSta.Y)
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                            }
                            else
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                            }
                        }
                        else
                        {
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                            }
                        }
                    }
                }
                else
                {
                    // The previous point is to the west.
                    if (this.CenterPoint.X > prevSta.X)
                    {
                        // With zero Y components, a previous point to the north gives the
                        // smaller-X vector; otherwise the larger-X vector is given.
                        if (perpendicularVectors[0].Y == perpendicularVectors[1].Y)
                        {
                            if (this.CenterPoint.Y < prevSta.Y)
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                            }
                            else
                            {
                                if (perpendicularVectors[0].X > perpendicularVectors[1].X)
                                {
                                    negativeDef = perpendicularVectors[0];
                                    posiitveDef = perpendicularVectors[1];
                                }
                                else
                                {
                                    negativeDef = perpendicularVectors[1];
                                    posiitveDef = perpendicularVectors[0];
                                }
                            }
                        }
                        else
                        {
                            // With non-zero Y components, the smaller-Y vector is taken, as in the
                            // forward eastern case.
                            if (perpendicularVectors[0].Y > perpendicularVectors[1].Y)
                            {
                                negativeDef = perpendicularVectors[1];
                                posiitveDef = perpendicularVectors[0];
                            }
                            else
                            {
                                negativeDef = perpendicularVectors[0];
                                posiitveDef = perpendicularVectors[1];
                            }
                        }
                    }
                    else
                    {
                        {
                            // The previous point is to the east, and the larger-Y vector is taken.
                            // There is no separate zero-Y case here, so equal Y values select
                            // perpendicularVectors[1].
                            if (perpendicularVectors[0].Y > perpendicularVectors[1].Y)
                            {
                                negativeDef = perpendicularVectors[0];
                                posiitveDef = perpendicularVectors[1];
                            }
                            else
                            {
                                negativeDef = perpendicularVectors[1];
                                posiitveDef = perpendicularVectors[0];
                            }
                        }
                    }
                }
            }
            // Only negativeDef from the branches matters here. Whichever tangent vector gives the
            // smaller GeomUtility.GetLength against it becomes the right-side direction, and the
            // other one the left; a tie puts tangentVectors[0] on the right. The final directions
            // therefore always come from the horizontal element, and the helper line only fixes
            // their orientation.
            double length1 = GeomUtility.GetLength(negativeDef, tangentVectors[0]);
            double length2 = GeomUtility.GetLength(negativeDef, tangentVectors[1]);
            if (length1 > length2)
            {
                negativeDef = tangentVectors[1];
                posiitveDef = tangentVectors[0];
            }
            else
            {
                negativeDef = tangentVectors[0];
                posiitveDef = tangentVectors[1];
            }
            // CenterPoint itself is replaced: it is moved by PglOffset along the right-side
            // direction, so the edges and the bottom point are measured from the shifted center.
            this.CenterPoint = GeomUtility.MovePoint(this.CenterPoint, GeomUtility.NormalizeVector(negativeDef), this.PglOffset);
            // The left edge lies LeftOffset along the left direction and the right edge
            // RightOffset along the right direction, both from the shifted center.
            leftPoint = GeomUtility.AddXYZ(this.CenterPoint, GeomUtility.MultiplyVector(GeomUtility.NormalizeVector(posiitveDef), LeftOffset));
            rightPoint = GeomUtility.AddXYZ(this.CenterPoint, GeomUtility.MultiplyVector(GeomUtility.NormalizeVector(negativeDef), RightOffset));
            leftPoint.Length = rightPoint.Length = this.CenterPoint.Length;
            this.BottomPoint = this.CenterPoint.Clone();
            this.BottomPoint.Z -= 1;
            // Edge height drops by width times slope percent: a LeftOffset of 3.5 and a LeftSlope
            // of 2 give Z = center Z - 0.07, and a negative slope raises the edge. A null center Z
            // gives a null edge Z.
            leftPoint.Z = CenterPoint.Z + (LeftOffset*(-LeftSlope) / 100.0);
            rightPoint.Z = CenterPoint.Z + (RightOffset * (-RightSlope) / 100.0);
        }
        /// <summary>
        /// Occurs when a property value changes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// With no listener attached, nothing happens, not even the switch to modified, so Type
        /// only tracks edits made while something observes the section.
        /// </summary>
        private void RaisePropertyChanged (string property)
        {
            if (PropertyChanged != null)
            {
                _type = CrossSection.CSType.modified;
                PropertyChanged(this, new PropertyChangedEventArgs(property));
            }
        }
        #region IComparable<CrossSection> Members

        public int CompareTo(CrossSection rhs)
        {
            // Orders by station only; rhs must not be null.
            return (this.Sta.CompareTo(rhs.Sta));
        }

        #endregion

        #region IEquatable<CrossSection> Members

        public bool Equals(CrossSection other)
        {
            // Sections are equal when their stations differ by less than DeltaInDoubleComparsion,
            // so two sections with different names or widths at the same station are equal.
            // BindingList lookups such as IndexOf use this, and other must not be null.
            if (Math.Abs(this.Sta - other.Sta) < Constants.DeltaInDoubleComparsion)
                return true;
            return false;
        }
        /// <summary>
        /// Clones cross section without parent and Z data
        /// </summary>
        /// <returns></returns>
        public CrossSection Clone()
        {
            // Fields are copied directly, so the clone raises no events. Type is copied, while the
            // parent, MemberOf, all computed points, the rotation and IsInCenter are left unset.
            CrossSection outCs = new CrossSection ();
            outCs.Sta = this.Sta ;
            outCs.StaName = this.StaName ;
            outCs.Type = this.Type;
            outCs.m_LeftWidth = this.m_LeftWidth ;
            outCs.m_RightWidth = this.m_RightWidth;
            outCs.m_LeftSlope = this.m_LeftSlope;
            outCs.m_RightSlope = this.m_RightSlope;
            outCs.m_PglOffset = this.m_PglOffset;
            return outCs;
        }

        #endregion
        public override string ToString()
        {
            // Only an exactly empty StaName shows the station, for example (1250); a null StaName,
            // as the parameterless constructors leave it, is returned as it is.
            if (StaName == String.Empty)
                return "(" + Sta + ")";
            else
                return StaName;
        }
        /// <summary>
        /// Sets the appropriate width and slopes based on crossection collection.
        /// </summary>
        /// <param name="collection">The collection.</param>
        public void SetAppropriateWidthAndSlopes(CrossSectionCollection collection )
        {
            // After the loop, prevCs is the last section below this station and nextCs the first
            // section above it.
            CrossSection nextCs= null;
            CrossSection prevCs = null;
            // IMPORTANT
            collection.SortCrossSectionsBySTA();
            // The loop relies on the collection having just been sorted in place by station, then
            // by name, which also reorders the caller's collection. For example, stations 100, 150
            // and 200 with this section at 170 leave prevCs at 150 and nextCs at 200.
            foreach (CrossSection cs in collection)
            {
                // A section at this station gives its widths and slopes, and the search ends.
                if (Math.Abs( cs.Sta - this.Sta) < Constants.DeltaInDoubleComparsion)
                {
                    // These assignments go through the setters, so listeners are notified and the
                    // section may be marked modified; PglOffset is not copied in this case.
                    this.RightOffset = cs.RightOffset;
                    this.LeftOffset = cs.LeftOffset;
                    this.RightSlope = cs.RightSlope;
                    this.LeftSlope = cs.LeftSlope;
                    return;
                }
                else
                {
                    if (cs.Sta > this.Sta)
                    {
                        nextCs = cs;
                        break;

                    }
                    else
                        prevCs = cs;
                }
            }
            if (prevCs == null && nextCs == null)
            {
                // An empty collection resets the widths and slopes to their defaults.
                this.RightOffset = Constants.DefaultLineWidth;
                this.LeftOffset = Constants.DefaultLineWidth;
                this.RightSlope = Constants.DefaultLineSlope;
                this.LeftSlope = Constants.DefaultLineSlope;
            }
            else if (prevCs == null || nextCs == null)
            {
                // With a neighbour on one side only, that neighbour's values are copied unchanged.
                this.RightOffset = (prevCs == null) ? nextCs.RightOffset : prevCs.RightOffset;
                this.LeftOffset = (prevCs == null) ? nextCs.LeftOffset : prevCs.LeftOffset;
                this.RightSlope = (prevCs == null) ? nextCs.RightSlope : prevCs.RightSlope;
                this.LeftSlope = (prevCs == null) ? nextCs.LeftSlope : prevCs.LeftSlope;
            }
            else
            {
                {
                    // Between two sections, the helper computes all five values, including
                    // PglOffset, from both neighbours and this station and writes the fields
                    // directly. This path raises no PropertyChanged and leaves Type unchanged.
                    CrossSectionHelper.GetMiddleCrossectionValues(prevCs, nextCs, this.Sta, out this.m_RightWidth, out this.m_LeftWidth, out this.m_RightSlope, out this.m_LeftSlope,out this.m_PglOffset);
                }
            }

        }

        /// <summary>
        /// Set only by the parent-only constructor and ParentAlignment; Clone does not carry it.
        /// </summary>
        private Alignment m_parentAlignment;
        /// <summary>
        /// Set by the full constructor, by PglOffset and by the interpolation branch of
        /// SetAppropriateWidthAndSlopes, and used to shift the center in FindLeftAndRightPointL.
        /// </summary>
        private double m_PglOffset;
        private string m_StaName;

        }
}
