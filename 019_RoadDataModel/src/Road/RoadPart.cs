/*
 * Wraps an alignment part in a relocated copy and derives road cross sections along it. The
 * constructor clones the horizontal and vertical elements and moves them by a centre point. It
 * then builds FullCrossSections from the source part's sections: sorted, rounded, and with
 * duplicate stations dropped. PrepareCrossSections gives each stored section its centre point,
 * which CalculateCS reads when it interpolates a section from the two stored sections around a
 * station; CrossSectionHelper then places that section in space. Skewed sections come from
 * searching along the station for the place where the left or right edge reaches the requested
 * angle. Three caches hold results: _crossSections, keyed by station and angle, for
 * GetCorssSection, and the two generated lists, which store and hand out copies, for
 * GetCrossSection2.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Curves.Vertical;
using RoadDataModel.Exceptions;


namespace RoadDataModel.Road
{
    /// <summary>
    /// Serializable because Serialize writes the whole object with BinaryFormatter. Every field,
    /// including the parent alignment, the caches and the nested key class, is part of that graph.
    /// </summary>
    [Serializable]
    public class RoadPart : AlignmentPart
    {
        #region Fields and properties
        /// <summary>
        /// The source alignment part this copy was made from. The constructor sets it, and
        /// ParentProject, ZRotationRad, CenterPointCoordinates and ClearTopologyInformation walk up
        /// from it to the project.
        /// </summary>
        private AlignmentPart _parentAlignment;
        /// <summary>
        /// Stored sections in station order, one per distinct station. CalculateCS,
        /// FindCrossSectionAndNeighborsByStation and the edge searches interpolate between these.
        /// </summary>
        private CrossSectionCollection _fullCrossSection;
        /// <summary>
        /// Centre point given to the constructor. The horizontal elements were moved by it, and the
        /// vertical ones by its Z when Z is set.
        /// </summary>
        private SpaceXYZ _centerPoint;
        private int? _roadElementId;
        /// <summary>
        /// Cache of square sections built by CalculateCrossSection. Entries go in and come out as
        /// copies made by CopyCorssSection, and lookups match a station within 1E-6.
        /// </summary>
        private List<CrossSection> _generatedCorssSection;
        /// <summary>
        /// Cache of three-entry arrays from CalculateCrossSection2, matched by the middle section's
        /// station and by its rotation angle of PI/2 plus skew.
        /// </summary>
        private List<CrossSection[]> _generatedCorssSectionRotated;
        /// <summary>
        /// Cache for GetCorssSection and GetCorssSectionOld, keyed by requested station and angle
        /// with tolerance equality. The stored arrays are handed to callers as they are, so any
        /// change a caller makes to them stays in the cache.
        /// </summary>
        private Dictionary<Ek_ExStatSta, CrossSection[]> _crossSections = new Dictionary<Ek_ExStatSta, CrossSection[]>();
        /// <summary>
        /// Returns the centre point passed to the constructor, not the project movement vector that
        /// CenterPointCoordinates returns.
        /// </summary>
        public SpaceXYZ ProjectCenterPoint { get { return _centerPoint; } }
        /// <summary>
        /// Platform element index which road part creates
        /// </summary>
        public int? RoadElementId { get { return _roadElementId; } set { _roadElementId = value; } }
        /// <summary>
        /// Prent road project
        /// </summary>
        public LandXMLProject ParentProject
        {
            // Walks from the part to its alignment, then the road, then the project; a null at any
            // link throws NullReferenceException.
            get { return this._parentAlignment.ParentAlignment.ParentRoad.ParentProject; }
        }
        /// <summary>
        /// Parent alignment
        /// </summary>
        public AlignmentPart ParentAlignment { get { return _parentAlignment; } set { _parentAlignment = value; } }
        /// <summary>
        /// Formation profile of probable road
        /// </summary>
        public CrossSectionCollection FullCrossSections { get { return _fullCrossSection; } set { _fullCrossSection = value; } }
        /// <summary>
        /// Project Z rotation, read through the same parent chain as ParentProject.
        /// </summary>
        public double ZRotationRad
        {
            get
            {
                return ParentAlignment.ParentAlignment.ParentRoad.ParentProject.ZRotation;
            }
        }

        public SpaceXYZ CenterPointCoordinates
        {
            get
            {
                // With AssignCenterPointCoordinates set, the project movement vector is returned;
                // otherwise a new origin point (0, 0, 0), so the result is never null from this
                // branch.
                if (this.ParentAlignment.ParentAlignment.ParentRoad.ParentProject.AssignCenterPointCoordinates)
                {
                    return this.ParentAlignment.ParentAlignment.ParentRoad.ParentProject.MovementInformation.GetMovementVector();
                }
                else
                {
                    return new SpaceXYZ(0, 0, 0);
                }
            }
        }

        /// <summary>
        /// Cross sections generated at right angle
        /// </summary>
        private List<CrossSection> GeneratedCorssSection
        {
            get
            {
                // Created on first use, so the getter never returns null even while the field is
                // null.
                if (_generatedCorssSection == null)
                {
                    _generatedCorssSection = new List<CrossSection>();
                }
                return _generatedCorssSection;
            }
        }

        /// <summary>
        /// Cross section arrays generated with a skew angle
        /// </summary>
        private List<CrossSection[]> GeneratedCorssSectionRotated
        {
            get
            {
                // Same lazy creation as GeneratedCorssSection, so callers can add to or scan the
                // list without a null check.
                if (_generatedCorssSectionRotated == null)
                {
                    _generatedCorssSectionRotated = new List<CrossSection[]>();
                }
                return _generatedCorssSectionRotated;
            }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Move the alignment to the new location
        /// </summary>
        /// <param name="part">The alignment</param>
        /// <param name="centerPoint">New alignent's start location</param>
        public RoadPart(AlignmentPart part, SpaceXYZ centerPoint)
            : base(part.Start, part.Length + part.Start)
        {
            // The base receives the part's start station and its end station (Start + Length), so
            // this copy covers the same station range as the source.
            _centerPoint = centerPoint;
            ObjectGuid = part.ObjectGuid;
            //move all horizontal equations
            foreach (IHorizontalElement equation in part.HorizontalProfile)
            {
                // Move is applied to a clone, not to the source part's element, and the moved
                // clone is added to this part's horizontal profile.
                IHorizontalElement hequation = (IHorizontalElement)equation.Clone();
                hequation.Move(centerPoint);
                this.HorizontalProfile.Add(hequation);
            }

            //move all vertical equations
            VerticalProfile = new List<IVerticalElement>();
            // TopologyProfile stays null unless the source part has a topology profile whose index
            // is other than -1.
            TopologyProfile = null;
            // Vertical elements are shifted only when the centre point has a Z; without one, they
            // are cloned and re-stationed but not moved.
            if (centerPoint.Z != null)
            {
                // Z goes into Y while X and Z are zeroed, so for Z = 120 every vertical element is
                // moved by (0, 120, 0); the vertical elements carry station in X, as the station
                // setup below reads it.
                SpaceXYZ moveXYZ = centerPoint.Clone();
                moveXYZ.X = 0;
                moveXYZ.Y = (double)centerPoint.Z;
                moveXYZ.Z = 0;

                foreach (IVerticalElement equation in part.VerticalProfile)
                {
                    IVerticalElement vequation = (IVerticalElement)equation.Clone();
                    vequation.Move(moveXYZ);
                    // The station range is derived from the source element's X coordinates: a
                    // start X of 40 and an end X of 90 give StartLength 40 and Length 50.
                    vequation.StartLength = equation.StartPoint.X;
                    vequation.Length = equation.EndPoint.X - equation.StartPoint.X;
                    vequation.EndLength = equation.StartLength + equation.Length;
                    VerticalProfile.Add(vequation);
                }

                // add the topology profile
                if (part.TopologyProfileIndex != -1 && part.TopologyProfile != null)
                {
                    // Topology elements get the same clone, shift and station setup as the
                    // vertical profile, in their own list.
                    TopologyProfile = new List<IVerticalElement>();
                    foreach (IVerticalElement equation in part.TopologyProfile)
                    {
                        IVerticalElement vequation = (IVerticalElement)equation.Clone();
                        vequation.Move(moveXYZ);
                        vequation.StartLength = equation.StartPoint.X;
                        vequation.Length = equation.EndPoint.X - equation.StartPoint.X;
                        vequation.EndLength = equation.StartLength + equation.Length;
                        TopologyProfile.Add(vequation);
                    }
                }
            }
            else
            {
                // Without a Z, the same station setup is applied to the clones, but Move is never
                // called.
                foreach (IVerticalElement equation in part.VerticalProfile)
                {
                    IVerticalElement vequation = (IVerticalElement)equation.Clone();
                    vequation.StartLength = equation.StartPoint.X;
                    vequation.Length = equation.EndPoint.X - equation.StartPoint.X;
                    vequation.EndLength = equation.StartLength + equation.Length;
                    VerticalProfile.Add(vequation);
                }
                // add the topology profile
                if (part.TopologyProfileIndex != -1 && part.TopologyProfile != null)
                {
                    TopologyProfile = new List<IVerticalElement>();
                    foreach (IVerticalElement equation in part.TopologyProfile)
                    {
                        IVerticalElement vequation = (IVerticalElement)equation.Clone();
                        vequation.StartLength = equation.StartPoint.X;
                        vequation.Length = equation.EndPoint.X - equation.StartPoint.X;
                        vequation.EndLength = equation.StartLength + equation.Length;
                        this.TopologyProfile.Add(vequation);
                    }
                }
            }

            // Names, group indices and profile indices are copied from the source, and the linear
            // unit is fixed to meters whatever unit the source used.
            this.ObjectName = part.ObjectName;
            this.Name = part.Name;
            this.ParentAlignment = part;
            // The source collection itself is assigned here, and the sort and station rounding
            // below act on the objects it holds as well.
            this.CrossSections = part.CrossSections;
            this.FullCrossSections = null;
            this.LinearUnit = LandXMLProject.Units.meter;
            this.TopologyGroupIndex = part.TopologyGroupIndex;
            this.TopologyProfileIndex = part.TopologyProfileIndex;
            this.VerticalGroupIndex = part.VerticalGroupIndex;
            this.VerticalProfileIndex = part.VerticalProfileIndex;

            //prepare full crossections
            FullCrossSections = new CrossSectionCollection();
            // first sort AlignmentPart cross sections 
            part.CrossSections.SortCrossSectionsBySTA();
            // Sections are sorted first, so FullCrossSections ends up in station order and keeps
            // the first section at each station: rounded stations 10.0, 10.0 and 20.0 yield clones
            // at 10.0 and 20.0 only.
            foreach (CrossSection crossSection in part.CrossSections)
            {
                bool sameSta = true;
                // Rounding to Constants.DoubleRoundValue digits is written back to the source
                // part's section before the duplicate test compares it.
                crossSection.Sta = Math.Round(crossSection.Sta, Constants.DoubleRoundValue);
                foreach (CrossSection oneCrossSection in FullCrossSections)
                {
                    if (Math.Abs(oneCrossSection.Sta - crossSection.Sta) < Constants.DeltaInDoubleComparsion)
                    {
                        sameSta = false;
                        break;
                    }
                }
                // sameSta stays true only when no section kept so far lies within
                // DeltaInDoubleComparsion of this station; a clone is then added.
                if (sameSta)
                {
                    this.FullCrossSections.Add(crossSection.Clone());
                }
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Delegates to the project through the parent chain, passing allSurfaces on unchanged.
        /// </summary>
        public void ClearTopologyInformation(bool allSurfaces)
        {
            this.ParentAlignment.ParentAlignment.ParentRoad.ParentProject.ClearTopologyData(allSurfaces);
        }

        /// <summary>
        /// Writes the whole object graph, including parents and caches, into a byte array with
        /// BinaryFormatter.
        /// </summary>
        public byte[] Serialize()
        {
            MemoryStream mem = new MemoryStream();
            BinaryFormatter bf = new BinaryFormatter();
            bf.Serialize(mem, this);
            byte[] stringpart = mem.ToArray();
            mem.Close();
            return stringpart;
        }

        /// <summary>
        /// Reads a graph written by Serialize. The cast throws InvalidCastException if the root
        /// object is not a RoadPart.
        /// </summary>
        public static RoadPart Deserialize(byte[] stringPart)
        {
            MemoryStream mem = new MemoryStream(stringPart);
            BinaryFormatter bf = new BinaryFormatter();
            // REX.Common.REXSerializationBinder maps the stored type names to types while the
            // graph is read.
            bf.Binder = new REX.Common.REXSerializationBinder();
            RoadPart part = (RoadPart)bf.Deserialize(mem);
            mem.Close();
            return part;
        }

        ///<summary>
        ///Find left and right points link in function of station, if rotation angle != PI/2
        ///</summary>
        ///<param name="cs">cross section will rotate</param>
        ///<param name="rotationAngle">rotation angle of the cross section</param>
        private void RecalculateLeftRightPoints(CrossSection cs, double rotationAngle)
        {
            // Replaces LeftPoint, RightPoint, BottomPoint and TransformationVector of cs after
            // rotating the section by -rotationAngle. rotationAngle is counted from the square
            // position, so 0 means a right-angle section; GetCorssSection passes angleRad - PI/2.
            SpaceXYZ newLeftPoint = null;
            SpaceXYZ newRightPoint = null;
            SpaceXYZ newBottomPoint = null;
            SpaceXYZ newTranformationVector = null;

            // Left width and slope are passed for both sides, so both returned candidates lie at
            // the left width. The horizontal and vertical tangents at the centre point are passed
            // in, with the vertical one evaluated at the centre's length and Z, or 0 if Z is
            // missing.
            CrossSectionHelper.RotationCrossSection(cs.CenterPoint, cs.LeftWidth, cs.LeftSlope,
                                                    cs.LeftWidth, cs.LeftSlope, -rotationAngle,
                                                    cs.CenterPoint.HorizontalSegment.GetTangentParameters(cs.CenterPoint),
                                                    cs.CenterPoint.VerticalSegment.GetTangentParameters(new SpaceXYZ(cs.CenterPoint.Length, cs.CenterPoint.Z ?? 0)),
                                                    out newLeftPoint,
                                                    out newRightPoint,
                                                    out newBottomPoint,
                                                    out newTranformationVector
                                                    );

            // Of the two candidates, the one nearer the current LeftPoint is kept: if g1 > g2,
            // newRightPoint is the nearer one and becomes the left point. cs.LeftPoint must
            // already be set, and every caller here runs FindLeftAndRightPoint first.
            double g1 = GeomUtility.GetLength(cs.LeftPoint, newLeftPoint), g2 = GeomUtility.GetLength(cs.LeftPoint, newRightPoint);
            if (g1 > g2)
            {
                cs.LeftPoint = newRightPoint;
            }
            else
            {
                cs.LeftPoint = newLeftPoint;
            }

            SpaceXYZ uselessLeft = null;
            SpaceXYZ uselessRight = null;
            // Second rotation, with the right width and slope. Its extra outputs go to uselessLeft
            // and uselessRight and are read only as fallbacks below.
            CrossSectionHelper.RotationCrossSection(cs.CenterPoint, cs.RightWidth, cs.RightSlope,
                                                    cs.RightWidth, cs.RightSlope, -rotationAngle,
                                                    cs.CenterPoint.HorizontalSegment.GetTangentParameters(cs.CenterPoint),
                                                    cs.CenterPoint.VerticalSegment.GetTangentParameters(new SpaceXYZ(cs.CenterPoint.Length, cs.CenterPoint.Z ?? 0)),
                                                    out newLeftPoint,
                                                    out newRightPoint,
                                                    out uselessLeft,
                                                    out uselessRight);
            // Same nearest-candidate rule, measured from the current RightPoint.
            g1 = GeomUtility.GetLength(cs.RightPoint, newLeftPoint);
            g2 = GeomUtility.GetLength(cs.RightPoint, newRightPoint);
            if (g1 > g2)
            {
                cs.RightPoint = newRightPoint;
            }
            else
            {
                cs.RightPoint = newLeftPoint;
            }

            // BottomPoint and TransformationVector come from the first (left) rotation, falling
            // back to the second call's outputs where the first gave null.
            cs.BottomPoint = newBottomPoint != null ? newBottomPoint : uselessLeft;
            cs.TransformationVector = newTranformationVector != null ? newTranformationVector : uselessRight;
        }

        /// <summary>
        /// Square case: a rotation of 0 from the right angle.
        /// </summary>
        private void RecalculateLeftRightPoints(CrossSection cs)
        {
            RecalculateLeftRightPoints(cs, 0);
        }

        ///<summary>
        ///Find current points of cross sections
        ///</summary>
        public void PrepareCrossSections()
        {
            // All centre points are set in a first pass. RecalculateLeftRightPoints in the next
            // pass reads each CenterPoint with its horizontal and vertical segments, and
            // CalculateCS later reads CenterPoint.Length of these stored sections.
            foreach (CrossSection cs in FullCrossSections)
            {
                SpaceXYZ centerPointTemp = GetPointAtLength(cs.Sta, this.VerticalProfile);
                cs.CenterPoint = centerPointTemp;
            }

            // FindLeftAndRightPoint sets the edge points before RecalculateLeftRightPoints, which
            // chooses its rotated candidates by their distance from those points.
            foreach (CrossSection cs in FullCrossSections)
            {
                cs.FindLeftAndRightPoint(this);
                RecalculateLeftRightPoints(cs);
            }
        }

        /// <summary>
        /// Samples from the first to the last stored station in steps of 1, plus the end station,
        /// and interpolates a section at each: stations 10.5 and 13 give samples at 10.5, 11.5,
        /// 12.5 and 13.
        /// </summary>
        private List<CrossSection> NormalizeCrossSection(bool combineCrossSection)
        {
            List<SpaceXYZ> centerPoints = new List<SpaceXYZ>();
            List<CrossSection> retValList = new List<CrossSection>();


            double start = 0;
            double end = 0;

            // With no stored sections, start and end stay 0, the loop is skipped, and only the
            // point at station 0 is sampled.
            if (this.FullCrossSections.Count > 0)
            {
                start = FullCrossSections[0].Sta;
                end = FullCrossSections[FullCrossSections.Count - 1].Sta;
            }
            for (; start < end; start++)
            {
                // Points come from ParentAlignment combined with this part's vertical profile, not
                // from this part's own moved horizontal elements.
                centerPoints.Add(ParentAlignment.GetPointAtLength(start, VerticalProfile));
            }

            centerPoints.Add(ParentAlignment.GetPointAtLength(end, VerticalProfile));

            int found = 0;
            for (int i = 0; i < centerPoints.Count; i++)
            {
                CrossSection pre, fol;
                // found is carried from one sample to the next and passed to each search.
                // Afterwards it becomes the returned index minus one, or 0 when 0 comes back, so
                // it never goes negative.
                int fou = CrossSectionHelper.FindPrecedingAndFollowingCs(this.FullCrossSections, centerPoints[i], found, out pre, out fol);
                found = (fou == 0) ? fou : fou - 1;
                retValList.Add(CalculateCS(centerPoints[i], pre, fol));
            }
            // When combining, the stored sections are appended to the samples before the sort.
            if (combineCrossSection)
            {
                retValList.AddRange(this.FullCrossSections);
            }
            // List.Sort uses CrossSection's default comparer, so CrossSection must be comparable
            // or Sort throws InvalidOperationException.
            retValList.Sort();

            return retValList;
        }

        /// <summary>
        /// Returns the live list, not a copy, so changes the caller makes alter this part's
        /// horizontal geometry.
        /// </summary>
        public List<IHorizontalElement> GetAlignmentEquations()
        {
            return HorizontalProfile;
        }

        /// <summary>
        /// Returns the live vertical list; the constructor built it from clones, so it is not the
        /// source part's list.
        /// </summary>
        public List<IVerticalElement> GetProfileEquations()
        {
            return VerticalProfile;
        }

        /// <summary>
        /// Asks the vertical segment under the station for the Z move for the given thickness.
        /// Returns 0 when the station gives no point or the point has no vertical segment.
        /// </summary>
        public double GetVerticalOffsetForThickness(double thickness, double length)
        {
            //find point at length
            SpaceXYZ center = GetPointAtLength(length, this.VerticalProfile);
            if (center != null && center.VerticalSegment != null)
            {
                //Find possitions in the vertical segment
                return center.VerticalSegment.FindZMoveFactorForThickness(thickness, length);
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Function for get center point of road by station
        /// </summary>
        /// <param name="station">station of center</param>
        /// <returns>center point of road</returns>
        public SpaceXYZ GetRoadCenterPoint(double station)
        {
            // Uses the cached square section from GetCorssSection, so repeated calls at one
            // station return the same point object.
            CrossSection fourthCSurface = GetCorssSection(station);
            return fourthCSurface.CenterPoint;
        }

        /// <summary>
        /// Function for get information about surfaces avoiding the extra step of getting also left and right surface. 
        /// </summary>
        /// <param name="length">station of center</param>
        /// <returns>crosssection element</returns>
        public CrossSection GetCorssSection(double length)
        {
            // The angle PI/2 takes the right-angle branch, which fills only the middle entry of
            // the array.
            return GetCorssSection(length, Math.PI / 2)[1];
        }

        /// <summary>
        /// Returns an array of lower neighbour, section at length, upper neighbour. At a right
        /// angle both neighbours stay null; for other angles the searches below find where the left
        /// and right edges reach the requested angle.
        /// </summary>
        public CrossSection[] GetCorssSection(double length, double angleRad)
        {
            // The key uses the angle as given, before the adjustments below for negative angles
            // and angles above PI.
            Ek_ExStatSta ek_ExStatAngl = new Ek_ExStatSta(length, angleRad);
            CrossSection[] retVal = new CrossSection[3];

            // A cache hit returns the stored array itself, not a copy.
            if (_crossSections.Count > 0 && _crossSections.ContainsKey(ek_ExStatAngl))
            {
                return _crossSections[ek_ExStatAngl];
            }

            double angleSmaller2Pi = 0;
            double skewMethode = 1;

            //makes the angle internal
            if (angleRad < 0)
            {
                // Any negative angle is treated as a right angle.
                angleRad = Math.PI / 2;
            }
            // Angles above PI are reduced modulo PI only for the branch test: 3*PI/2 gives PI/2
            // and so takes the right-angle branch.
            if (angleRad > Math.PI)
            {
                angleSmaller2Pi = angleRad % Math.PI;
            }
            else
            {
                angleSmaller2Pi = angleRad;
            }

            //find point at length
            SpaceXYZ center = GetPointAtLength(length, this.VerticalProfile);
            //find cross section at the center and assume that those are the cross sections for the center.
            CrossSection previous, next;
            // The stored sections around the centre point are the interpolation inputs for the
            // middle section.
            CrossSectionHelper.FindPrecedingAndFollowingCs(FullCrossSections, center, out previous, out next);

            //direct vector to the cs of the center
            if (Math.Abs(angleSmaller2Pi - Math.PI / 2) < Constants.DeltaInDoubleComparsion)
            {
                // Right angle: only the interpolated middle section is filled and cached.
                retVal[1] = CalculateCS(center, previous, next);
                _crossSections.Add(ek_ExStatAngl, retVal);
            }
            else
            {
                // The middle starts as the interpolated square section. Angles above PI/2 set
                // skewMethode to -1, which reverses the direction of the left-edge search.
                CrossSection newCrossSection = CalculateCS(center, previous, next);
                //how far we want to go to find and advance
                if (angleSmaller2Pi > Math.PI / 2)
                    skewMethode = -1;
                //set the start value for the algorithm
                double smallLenghtStep = Length / 100;
                // The first probe is one hundredth of the part's length away, so a 250 m part
                // starts with 2.5 m steps.
                double station = length + smallLenghtStep * skewMethode;
                double lastStation = length;
                //calculate diractional vector relative to the start and center point.
                SpaceXYZ p2 = GetPointAtLength(length + 1E-2, this.VerticalProfile);
                SpaceXYZ diractionalVector = GeomUtility.SubXYZ(p2, center);

                CrossSection leftCS = null;
                try
                {
                    // The station found by the search is kept, but the section there is rebuilt at
                    // right angles with GetCrossSection2, and only its left point is taken over.
                    leftCS = FindLeftPoint(ref lastStation, ref station, ref smallLenghtStep,
                                                         ref skewMethode, ref diractionalVector,
                                                         ref center, ref angleRad);
                    if (leftCS != null)
                        leftCS = GetCrossSection2(leftCS.Sta); //assign right angle cross section to left point
                }
                catch (Exception e)
                {
                    // Exceptions are discarded, and leftCS keeps its last assigned value (null if
                    // the search itself threw), so the middle then keeps its interpolated left
                    // point.
                    e.ToString();
                }
                // The right edge is searched in the opposite direction, with the reference
                // direction pointing 0.01 back from the centre.
                skewMethode *= -1;
                smallLenghtStep = Length / 100;
                station = length + smallLenghtStep * skewMethode;
                lastStation = length;
                p2 = GetPointAtLength(length - 1E-2, this.VerticalProfile);
                diractionalVector = GeomUtility.SubXYZ(p2, center);
                CrossSection rightCs = null;
                try
                {
                    rightCs = FindRightPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                               ref diractionalVector, ref center, ref angleRad);
                    if (rightCs != null)
                        rightCs = GetCrossSection2(rightCs.Sta); //assign right angle cross section to right point

                }
                catch (Exception e)
                {
                    e.ToString();
                }
                // Edges from the searches replace the interpolated ones only where a search
                // returned a section.
                if (leftCS != null)
                {
                    newCrossSection.LeftPoint = leftCS.LeftPoint;
                }
                if (rightCs != null)
                {
                    newCrossSection.RightPoint = rightCs.RightPoint;
                }
                newCrossSection.Type = CrossSection.CSType.generated;

                // Offsets are measured in plan only, with Z set to 0 on the centre and both edge
                // points.
                SpaceXYZ centerTemp = new SpaceXYZ(newCrossSection.CenterPoint.X, newCrossSection.CenterPoint.Y, 0);
                SpaceXYZ leftTemp = new SpaceXYZ(newCrossSection.LeftPoint.X, newCrossSection.LeftPoint.Y, 0);
                SpaceXYZ rightTemp = new SpaceXYZ(newCrossSection.RightPoint.X, newCrossSection.RightPoint.Y, 0);
                newCrossSection.LeftOffset = GeomUtility.GetLength(centerTemp, leftTemp);
                newCrossSection.RightOffset = GeomUtility.GetLength(centerTemp, rightTemp);

                //calculate back slope
                double leftDeltaZ = (newCrossSection.CenterPoint.Z ?? 0) - (newCrossSection.LeftPoint.Z ?? 0);
                // Slopes are percent drops from the centre to each edge: centre Z 100, edge Z 99.7
                // and offset 10 give 3. A missing Z counts as 0.
                double rightDeltaZ = (newCrossSection.CenterPoint.Z ?? 0) - (newCrossSection.RightPoint.Z ?? 0);

                newCrossSection.LeftSlope = leftDeltaZ / newCrossSection.LeftOffset * 100;
                newCrossSection.RightSlope = rightDeltaZ / newCrossSection.RightOffset * 100;

                // The edges are then rotated from the square position by angleRad - PI/2 around
                // this section.
                RecalculateLeftRightPoints(newCrossSection, angleRad - Math.PI / 2);

                // Each neighbour goes to index 2 if its station is above the middle's, and to
                // index 0 otherwise; if both fall on one side, the right neighbour overwrites the
                // left.
                if (leftCS != null)
                {
                    if (leftCS.Sta > newCrossSection.Sta)
                    {
                        retVal[2] = leftCS;
                    }
                    else
                    {
                        retVal[0] = leftCS;
                    }
                }
                if (rightCs != null)
                {
                    if (rightCs.Sta > newCrossSection.Sta)
                    {
                        retVal[2] = rightCs;
                    }
                    else
                    {
                        retVal[0] = rightCs;
                    }
                }
                retVal[1] = newCrossSection;
                _crossSections.Add(ek_ExStatAngl, retVal);
            }
            // The adjusted angle is stored on the middle, and because the same array is already in
            // the cache, it is stored there too.
            retVal[1].RotationAngleRad = angleRad;
            return retVal;
        }

        /// <summary>
        /// Function for get information about surfaces avoiding the extra step of getting also left and right surface. 
        /// </summary>
        /// <param name="length">station of center</param>
        /// <param name="angleRad">angle of cross section</param>
        /// <returns>crosssection element</returns>
        public CrossSection[] GetCorssSectionOld(double length, double angleRad)
        {
            // Variant that shares _crossSections with GetCorssSection, so whichever of the two
            // first fills a key decides what both return for it.
            Ek_ExStatSta ek_ExStatAngl = new Ek_ExStatSta(length, angleRad);

            if (_crossSections.Count > 0 && _crossSections.ContainsKey(ek_ExStatAngl))
            {
                return _crossSections[ek_ExStatAngl];
            }

            double angleSmaller2Pi = 0;
            double skewMethode = 1;

            //makes the angle internal
            if (angleRad < 0)
            {
                angleRad = Math.PI / 2;
            }
            if (angleRad > Math.PI)
            {
                angleSmaller2Pi = angleRad % Math.PI;
            }
            else
            {
                angleSmaller2Pi = angleRad;
            }

            //find point at length
            SpaceXYZ center = GetPointAtLength(length, this.VerticalProfile);
            //find cross section at the center and assume that those are the cross sections for the center.
            CrossSection previous, next;
            CrossSectionHelper.FindPrecedingAndFollowingCs(FullCrossSections, center, out previous, out next);

            //direct vector to the cs of the center
            if (Math.Abs(angleSmaller2Pi - Math.PI / 2) < Constants.DeltaInDoubleComparsion)
            {
                CrossSection[] csRetVal = new CrossSection[3];
                csRetVal[1] = CalculateCS(center, previous, next);
                _crossSections.Add(ek_ExStatAngl, csRetVal);
                return csRetVal;
            }

            if (angleSmaller2Pi > Math.PI / 2)
                skewMethode = -1;
            //set the start value for the algorithm
            double smallLenghtStep = Length / 100;
            double station = length + smallLenghtStep * skewMethode;
            double lastStation = length;
            //calculate diractional vector relative to the start and center point.
            SpaceXYZ p2 = GetPointAtLength(length + 1E-2, this.VerticalProfile);
            SpaceXYZ diractionalVector = GeomUtility.SubXYZ(p2, center);

            // Here the neighbours are the raw interpolated sections from the searches, not rebuilt
            // at right angles, and exceptions from the searches are not caught.
            CrossSection leftCS = FindLeftPoint(ref lastStation, ref station, ref smallLenghtStep,
                                                 ref skewMethode, ref diractionalVector,
                                                 ref center, ref angleRad);


            skewMethode *= -1;
            smallLenghtStep = Length / 100;
            station = length + smallLenghtStep * skewMethode;
            lastStation = length;
            p2 = GetPointAtLength(length - 1E-2, this.VerticalProfile);
            diractionalVector = GeomUtility.SubXYZ(p2, center);
            CrossSection rightCs = null;
            rightCs = FindRightPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                       ref diractionalVector, ref center, ref angleRad);



            // The middle section is built from scratch rather than by CalculateCS, with the bottom
            // point one unit below the centre; Z stays null if the centre has no Z.
            CrossSection newCrossSection = new CrossSection();
            newCrossSection.Sta = length;
            newCrossSection.CenterPoint = center;
            newCrossSection.BottomPoint = newCrossSection.CenterPoint.Clone(); newCrossSection.BottomPoint.Z--;
            // A failed search on either side throws LandXMLOperationException, reporting the
            // reduced angle and the station.
            if (leftCS == null || rightCs == null)
                throw new LandXMLOperationException("Alignment is too short to get crossection with angle " +
                                               angleSmaller2Pi + " at length " + length);
            newCrossSection.LeftPoint = leftCS.LeftPoint;
            newCrossSection.RightPoint = rightCs.RightPoint;
            newCrossSection.Type = CrossSection.CSType.generated;

            SpaceXYZ centerTemp = new SpaceXYZ(newCrossSection.CenterPoint.X, newCrossSection.CenterPoint.Y, 0);
            SpaceXYZ leftTemp = new SpaceXYZ(newCrossSection.LeftPoint.X, newCrossSection.LeftPoint.Y, 0);
            SpaceXYZ rightTemp = new SpaceXYZ(newCrossSection.RightPoint.X, newCrossSection.RightPoint.Y, 0);
            newCrossSection.LeftOffset = GeomUtility.GetLength(centerTemp, leftTemp);
            newCrossSection.RightOffset = GeomUtility.GetLength(centerTemp, rightTemp);

            //calculate back slope
            double? leftDelta = newCrossSection.CenterPoint.Z - newCrossSection.LeftPoint.Z;
            double? rightDelta = newCrossSection.CenterPoint.Z - newCrossSection.RightPoint.Z;
            // Slopes are set only when the centre and both edges have heights; a zero offset gives
            // a slope of 0 instead of a division.
            if (leftDelta != null && rightDelta != null)
            {
                newCrossSection.LeftSlope = (newCrossSection.LeftOffset == 0 ? 0 : (double)leftDelta / newCrossSection.LeftOffset) * 100;
                newCrossSection.RightSlope = (newCrossSection.RightOffset == 0 ? 0 : (double)rightDelta / newCrossSection.RightOffset) * 100;
            }

            //create cross sections array
            CrossSection[] retVal = new CrossSection[3];
            // Neighbours are placed in station order on either side of the middle, which is at
            // index 1 in both cases.
            if (leftCS.Sta < rightCs.Sta)
            {
                retVal[0] = leftCS;
                retVal[1] = newCrossSection;
                retVal[2] = rightCs;
            }
            else
            {
                retVal[2] = leftCS;
                retVal[1] = newCrossSection;
                retVal[0] = rightCs;
            }
            _crossSections.Add(ek_ExStatAngl, retVal);
            return retVal;
        }

        /// <summary>
        /// Recursive search along the station for the section whose left edge, seen from center,
        /// makes angleRad with diractionalVector. It steps by smallLenghtStep in the skewMethode
        /// direction while the target is still ahead, then steps back, halves the step and repeats
        /// until the step is below 1E-3.
        /// </summary>
        private CrossSection FindLeftPoint(ref double lastStation, ref double station,
                                                    ref double smallLenghtStep, ref double skewMethode,
                                                    ref SpaceXYZ diractionalVector, ref SpaceXYZ center, ref double angleRad)
        {
            // Leaving [Start, Start + Length], or having no stored sections on both sides, returns
            // null; the caller's ?? then falls back to its own last section.
            if (station > this.Length + Start || station < Start)
                return null;
            SpaceXYZ p = GetPointAtLength(station, this.VerticalProfile);
            CrossSection previous, next;
            CrossSectionHelper.FindPrecedingAndFollowingCs(FullCrossSections, p, out previous, out next);

            if (previous == null || next == null)
            {
                return null;
            }
            CrossSection cs = CalculateCS(p, previous, next);
            SpaceXYZ tempVector = GeomUtility.SubXYZ(cs.LeftPoint, center);
            // AngleBetweenVect compares the reference direction with the vector from the fixed
            // centre to this probe's left point.
            double angle = GeomUtility.AngleBetweenVect(diractionalVector, tempVector);
            // With skewMethode > 0, an angle still above angleRad means the target lies further
            // ahead; with skewMethode < 0, the test flips to an angle below angleRad.
            if (skewMethode > 0)
            {
                if (angle > angleRad)
                {
                    lastStation = station;
                    station = station + smallLenghtStep * skewMethode;
                    // The deeper result wins; if it is null, this probe's section is returned
                    // instead.
                    return FindLeftPoint(ref lastStation, ref station, ref smallLenghtStep,
                                                        ref skewMethode, ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
                else
                {
                    // Backing off one step returns to the last probe that passed, and halving the
                    // step bisects the gap: starting from a 2 m step, 11 halvings bring it below
                    // 1E-3 and end the search.
                    lastStation = lastStation - smallLenghtStep * skewMethode;
                    station = station - smallLenghtStep * skewMethode;
                    smallLenghtStep = smallLenghtStep / 2;
                    if (smallLenghtStep < 1E-3)
                    {
                        return cs;
                    }
                    return FindLeftPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                                ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
            }
            else
            {
                // Reverse direction: an angle still below angleRad keeps the search moving the
                // same way.
                if (angle < angleRad)
                {
                    lastStation = station;
                    station = station + smallLenghtStep * skewMethode;
                    return FindLeftPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                                ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
                else
                {
                    lastStation = lastStation - smallLenghtStep * skewMethode;
                    station = station - smallLenghtStep * skewMethode;
                    smallLenghtStep = smallLenghtStep / 2;
                    if (smallLenghtStep < 1E-3)
                    {
                        return cs;
                    }
                    return FindLeftPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                                ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
            }
        }

        /// <summary>
        /// Same bisection as FindLeftPoint, measured on the right edge and with each angle
        /// comparison reversed.
        /// </summary>
        private CrossSection FindRightPoint(ref double lastStation, ref double station,
                                                                ref double smallLenghtStep, ref double skewMethode,
                                                                ref SpaceXYZ diractionalVector, ref SpaceXYZ center, ref double angleRad)
        {
            if (station > this.Length + Start || station < Start)
                return null;
            SpaceXYZ p = GetPointAtLength(station, this.VerticalProfile);
            CrossSection previous, next;
            CrossSectionHelper.FindPrecedingAndFollowingCs(FullCrossSections, p, out previous, out next);
            if (previous == null || next == null)
            {
                return null;
            }
            CrossSection cs = CalculateCS(p, previous, next);

            // The angle is taken from the fixed centre to this probe's right point.
            SpaceXYZ tempVector = GeomUtility.SubXYZ(cs.RightPoint, center);
            double angle = GeomUtility.AngleBetweenVect(diractionalVector, tempVector);

            if (skewMethode > 0)
            {
                if (angle < angleRad)
                {
                    lastStation = station;
                    station = station + smallLenghtStep * skewMethode;
                    return FindRightPoint(ref lastStation, ref station, ref smallLenghtStep,
                                                    ref skewMethode, ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
                else
                {
                    lastStation = lastStation - smallLenghtStep * skewMethode;
                    station = station - smallLenghtStep * skewMethode;
                    smallLenghtStep = smallLenghtStep / 2;
                    if (smallLenghtStep < 1E-3)
                    {
                        return cs;
                    }
                    return FindRightPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                                ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
            }
            else
            {
                // Reverse direction: an angle still above angleRad keeps the right search moving.
                if (angle > angleRad)
                {
                    lastStation = station;
                    station = station + smallLenghtStep * skewMethode;
                    return FindRightPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode,
                                                                ref diractionalVector, ref center, ref angleRad) ?? cs;
                }
                else
                {
                    lastStation = lastStation - smallLenghtStep * skewMethode;
                    station = station - smallLenghtStep * skewMethode;
                    smallLenghtStep = smallLenghtStep / 2;
                    if (smallLenghtStep < 1E-3)
                    {
                        return cs;
                    }
                    return FindRightPoint(ref lastStation, ref station, ref smallLenghtStep, ref skewMethode, ref
                                                                diractionalVector, ref center, ref angleRad) ?? cs;
                }
            }
        }


        /// <summary>
        /// Interpolates widths, slopes and PGL offset between pre and fol by inverse distance along
        /// CenterPoint.Length. The edges are then placed with FindLeftAndRightPoint and
        /// RecalculateLeftRightPoints.
        /// </summary>
        private CrossSection CalculateCS(SpaceXYZ center, CrossSection pre, CrossSection fol)
        {
            //check pre and fol for null. should not happend
            if (pre == null)
            {
                // A missing neighbour falls back to the first or last stored section, so
                // FullCrossSections must then be non-empty or the indexing fails.
                pre = this.FullCrossSections[0];
            }
            if (fol == null)
            {
                fol = this.FullCrossSections[this.FullCrossSections.Count - 1];
            }

            // pre and fol must already have centre points, which PrepareCrossSections sets for the
            // stored sections.
            double dist1 = fol.CenterPoint.Length - center.Length;
            double dist2 = center.Length - pre.CenterPoint.Length;
            double coefOfEq1;
            double coefOfEq2;

            double tempWidthLeft = 0;
            double tempWidthRight = 0;
            double tempSlopeLeft = 0;
            double tempSlopeRight = 0;
            double tempOffsetPgl = 0;


            // A centre sitting on one of the neighbours takes that neighbour's values unchanged,
            // which also avoids dividing by zero below.
            if (Math.Abs(dist1) < Constants.DeltaInDoubleComparsion)
            {
                tempWidthLeft = fol.LeftOffset;
                tempWidthRight = fol.RightOffset;
                tempSlopeLeft = fol.LeftSlope;
                tempSlopeRight = fol.RightSlope;
                tempOffsetPgl = fol.PglOffset;
            }
            else if (Math.Abs(dist2) < Constants.DeltaInDoubleComparsion)
            {
                tempWidthLeft = pre.LeftOffset;
                tempWidthRight = pre.RightOffset;
                tempSlopeLeft = pre.LeftSlope;
                tempSlopeRight = pre.RightSlope;
                tempOffsetPgl = pre.PglOffset;
            }
            else
            {
                // Weights are inverse distances. With pre at 100, fol at 110 and the centre at
                // 104, dist1 is 6 and dist2 is 4, giving weight 0.4 to fol and 0.6 to pre; left
                // offsets of 3 (pre) and 5 (fol) then give 3.8.
                coefOfEq1 = 1 / dist1;
                coefOfEq2 = 1 / dist2;

                tempWidthLeft = (coefOfEq1 * fol.LeftOffset + coefOfEq2 * pre.LeftOffset) / (coefOfEq1 + coefOfEq2);
                tempWidthRight = (coefOfEq1 * fol.RightOffset + coefOfEq2 * pre.RightOffset) / (coefOfEq1 + coefOfEq2);
                tempSlopeLeft = (coefOfEq1 * fol.LeftSlope + coefOfEq2 * pre.LeftSlope) / (coefOfEq1 + coefOfEq2);
                tempSlopeRight = (coefOfEq1 * fol.RightSlope + coefOfEq2 * pre.RightSlope) / (coefOfEq1 + coefOfEq2);
                tempOffsetPgl = (coefOfEq1 * fol.PglOffset + coefOfEq2 * pre.PglOffset) / (coefOfEq1 + coefOfEq2);
            }


            // The station of the new section comes from center.Length, not from a requested
            // station.
            CrossSection cs = new CrossSection(center.Length, tempWidthLeft, tempWidthRight,
                                                tempSlopeLeft, tempSlopeRight, tempOffsetPgl);
            cs.CenterPoint = center;
            cs.FindLeftAndRightPoint(this);
            RecalculateLeftRightPoints(cs);

            cs.Type = CrossSection.CSType.generated;
            // StaName is the station formatted by double.ToString() under the current culture.
            cs.StaName = cs.Sta.ToString();

            return cs;
        }

        /// <summary>
        /// Gets the skewed sections for angleRad + PI/2 and passes each through
        /// MakeRotationAroundHorizontal. Missing neighbours are replaced by the rotated middle, so
        /// all three entries are non-null.
        /// </summary>
        private CrossSection[] RotateCrossSectionAroundLength(double length, double angleRad)
        {
            //find left or right rotation has been chosen based on input angle
            double skewAngle = angleRad + Math.PI / 2;

            CrossSection[] retVal = GetCorssSection(length, skewAngle);

            Func<CrossSection, CrossSection> rotationMethode =
                new Func<CrossSection, CrossSection>(MakeRotationAroundHorizontal);

            CrossSection[] retCRS = new CrossSection[3];
            retCRS[1] = rotationMethode(retVal[1]);

            retCRS[0] = retCRS[1];
            if (retVal[0] != null)
            {
                // Setting the angle writes into the array cached by GetCorssSection, since that
                // array is returned as stored; the neighbour is then rotated as a square section.
                retVal[0].RotationAngleRad = Math.PI / 2;
                retCRS[0] = rotationMethode(retVal[0]);
            }
            retCRS[2] = retCRS[1];
            if (retVal[2] != null)
            {
                retVal[2].RotationAngleRad = Math.PI / 2;
                retCRS[2] = rotationMethode(retVal[2]);
            }

            return retCRS;
        }

        /// <summary>
        /// A skew of 0 makes CalculateCrossSection2 return only the square middle section.
        /// </summary>
        private CrossSection BuildCrossSectionRightAngle(double length)
        {
            CrossSection[] temp = GetCrossSection2(length, 0);
            return temp[1];
        }

        /// <summary>
        /// function for getting crossection at station.
        /// </summary>
        /// <param name="station">Station along the alignment</param>
        /// <returns></returns>
        public virtual CrossSection GetCrossSection2(double station)
        {
            // Virtual, so a derived class can replace how the square section at a station is
            // produced.
            CrossSection retVal = CalculateCrossSection(station);
            return retVal;
        }


        /// <summary>
        /// function for getting crossection at station and angle.
        /// </summary>
        /// <param name="station">Station along the alignment</param>
        /// <param name="skewAngle">rotation angle of the crossection</param>
        /// <returns>A list of 3 cross sections</returns>
        public virtual CrossSection[] GetCrossSection2(double station, double skewAngle)
        {
            // Virtual entry point for the three-section array at a station and skew.
            CrossSection[] retVal = CalculateCrossSection2(station, skewAngle);
            return retVal;
        }

        /// <summary>
        /// Point on the profile at the station. It is replaced by the cached square section's
        /// centre when the first stored section has a non-zero PGL offset.
        /// </summary>
        private SpaceXYZ GetCenterPointAtLength(double station)
        {
            SpaceXYZ p = GetPointAtLength(station, VerticalProfile);

            if ((this.FullCrossSections.Count > 0) && Math.Abs(this.FullCrossSections[0].PglOffset) > Constants.DeltaInDoubleComparsion)
            {
                CrossSection tempCS = GetCorssSection(station);
                if (tempCS != null)
                {
                    // FindLeftAndRightPoint runs on the section object held in the GetCorssSection
                    // cache before that section's centre is read.
                    tempCS.FindLeftAndRightPoint(this);
                    p = tempCS.CenterPoint;
                }
            }
            return p;
        }
        /// <summary>
        /// Code for GetCrossSection2(double station)
        /// </summary>
        private CrossSection CalculateCrossSection(double station)
        {
            //Cross sections exist on the correct location
            CrossSection retVal = GetGeneratedCorssSectionByStation(station);
            // Square section at any station: a cached copy if one lies within 1E-6, an
            // extrapolation before Start or after End, and interpolation between stored sections
            // otherwise. New results are cached as copies.
            if (retVal != null)
            {
                return retVal;
            }

            if (station < Start)
            {
                //The station is outside the alignment
                //Extend the properties of the first and second cross sections
                // to either side of the start point
                double shift = Start - station;
                // Three samples inside the part, spaced by the overshoot: station Start - 5 gives
                // crs1 at Start, crs2 at Start + 5 and crs3 at Start + 10.
                CrossSection crs1 = CalculateCrossSection(Start);
                CrossSection crs2 = CalculateCrossSection(Start + shift);
                CrossSection crs3;
                //Find the 3'rd cross section. If moving "shift" meters from crs2 we
                // would have moved past the crs1, then we must use the 3'rd 
                // cross section at the same distance from crs1
                double sta3 = Start + 2 * shift;
                // If the third sample would pass End, crs2 is cloned and given that station
                // instead: with Start 0, End 30 and station -20, crs3 is a copy of crs2 at station
                // 40.
                if (sta3 > End)
                {
                    crs3 = crs2.Clone();
                    crs3.Sta = sta3;
                }
                else
                {
                    crs3 = CalculateCrossSection(sta3);
                }
                // Hermite.GetPrevious receives the three station/value pairs for each of the four
                // properties; its results become the widths and slopes at the outside station.
                double widthLeft = Hermite.GetPrevious(
                    crs1.Sta, crs1.LeftWidth,
                    crs2.Sta, crs2.LeftWidth,
                    crs3.Sta, crs3.LeftWidth);

                double widthRight = Hermite.GetPrevious(
                    crs1.Sta, crs1.RightWidth,
                    crs2.Sta, crs2.RightWidth,
                    crs3.Sta, crs3.RightWidth);

                double slopeLeft = Hermite.GetPrevious(
                    crs1.Sta, crs1.LeftSlope,
                    crs2.Sta, crs2.LeftSlope,
                    crs3.Sta, crs3.LeftSlope);

                double slopeRight = Hermite.GetPrevious(
                    crs1.Sta, crs1.RightSlope,
                    crs2.Sta, crs2.RightSlope,
                    crs3.Sta, crs3.RightSlope);

                // The overshoot (Start - station, 0, 0) is rotated by crs1's TransformationVector
                // and subtracted from crs1's centre, which gives the extrapolated centre point.
                SpaceXYZ direction = new SpaceXYZ(Start - station, 0, 0);
                SpaceXYZ location = CrossSectionHelper.Rotate(direction, crs1.TransformationVector);
                SpaceXYZ centerPoint = GeomUtility.SubXYZ(crs1.CenterPoint, location);
                SpaceXYZ i, j, bottom, transformation;
                // The edges, bottom point and transformation are rebuilt around that centre at
                // right angle (-PI/2) with the extrapolated widths and slopes.
                CrossSectionHelper.RotationCrossSection(centerPoint, location,
                    widthLeft, slopeLeft, widthRight, slopeRight,
                    -Math.PI / 2,
                    out i, out j, out bottom, out transformation);

                // crs1 is reused as the result. It is a separate object from the cached section at
                // Start, because the cache stores and returns copies.
                retVal = crs1;
                retVal.BottomPoint = bottom;
                retVal.CenterPoint = centerPoint;
                retVal.LeftPoint = i;
                retVal.LeftSlope = slopeLeft;
                retVal.LeftWidth = widthLeft;
                retVal.RotationAngleRad = Math.PI / 2;
                retVal.RightPoint = j;
                retVal.RightSlope = slopeRight;
                retVal.RightWidth = widthRight;
                retVal.TransformationVector = transformation;
                // The station is set last so that the cache entry added below is filed under the
                // requested station.
                retVal.Sta = station;
            }
            else if (station > End)
            {
                //The station is outside the alignment
                //Extend the properties of the last and second last cross sections
                // to either side of the end point
                double shift = station - End;
                // Mirror case after End: station End + 5 samples End, End - 5 and End - 10, using
                // a copy of crs2 when the third sample would fall before Start. Hermite.GetNext
                // takes the samples in rising station order.
                CrossSection crs1 = CalculateCrossSection(End);
                CrossSection crs2 = CalculateCrossSection(End - shift);
                CrossSection crs3;
                //Find the 3'rd cross section. If moving "shift" meters from crs2 we
                // would have moved past the crs1, then we must use the 3'rd 
                // cross section at the same distance from crs1
                double sta3 = End - 2 * shift;
                if (sta3 < Start)
                {
                    crs3 = crs2.Clone();
                    crs3.Sta = sta3;
                }
                else
                {
                    crs3 = CalculateCrossSection(sta3);
                }
                double widthLeft = Hermite.GetNext(
                    crs3.Sta, crs3.LeftWidth,
                    crs2.Sta, crs2.LeftWidth,
                    crs1.Sta, crs1.LeftWidth
                    );
                double widthRight = Hermite.GetNext(
                    crs3.Sta, crs3.RightWidth,
                    crs2.Sta, crs2.RightWidth,
                    crs1.Sta, crs1.RightWidth
                    );
                double slopeLeft = Hermite.GetNext(
                    crs3.Sta, crs3.LeftSlope,
                    crs2.Sta, crs2.LeftSlope,
                    crs1.Sta, crs1.LeftSlope
                    );
                double slopeRight = Hermite.GetNext(
                    crs3.Sta, crs3.RightSlope,
                    crs2.Sta, crs2.RightSlope,
                    crs1.Sta, crs1.RightSlope
                    );

                SpaceXYZ direction = new SpaceXYZ(station - End, 0, 0);
                SpaceXYZ location = CrossSectionHelper.Rotate(direction, crs1.TransformationVector);
                // The rotated overshoot is added to crs1's centre here, which moves the centre
                // past the end instead of before the start.
                SpaceXYZ centerPoint = GeomUtility.AddXYZ(crs1.CenterPoint, location);
                SpaceXYZ i, j, bottom, transformation;
                CrossSectionHelper.RotationCrossSection(centerPoint, location,
                    widthLeft, slopeLeft, widthRight, slopeRight,
                    -Math.PI / 2,
                    out i, out j, out bottom, out transformation);

                retVal = crs1;
                retVal.BottomPoint = bottom;
                retVal.CenterPoint = centerPoint;
                retVal.LeftPoint = i;
                retVal.LeftSlope = slopeLeft;
                retVal.LeftWidth = widthLeft;
                retVal.RotationAngleRad = Math.PI / 2;
                retVal.RightPoint = j;
                retVal.RightSlope = slopeRight;
                retVal.RightWidth = widthRight;
                retVal.TransformationVector = transformation;
                retVal.Sta = station;

            }
            else
            {
                //The cross section (with right angle) should to be calculated
                //Find the closest cross sections
                //Since all cross sections are given before the alignment has any direction then it does not 
                // really matter which CS is "next" and which CS is "previous".
                CrossSection previous, next;
                // Inside the part: interpolate between the stored sections around the centre
                // point.
                SpaceXYZ center = GetPointAtLength(station, this.VerticalProfile);
                CrossSectionHelper.FindPrecedingAndFollowingCs(FullCrossSections, center, out previous, out next);
                retVal = CalculateCS(center, previous, next);

                // The direction is the chord between centre points 0.005 before and 0.005 after.
                // Near Start or End, the centre itself replaces the missing side: at Start + 0.003
                // the chord runs from the centre to station + 0.005.
                double smallStationStep = 0.005;
                SpaceXYZ point1 = retVal.CenterPoint;
                if (retVal.Sta - smallStationStep > Start)
                {
                    point1 = GetCenterPointAtLength(retVal.Sta - smallStationStep);
                }

                SpaceXYZ point2 = retVal.CenterPoint;
                if (retVal.Sta + smallStationStep < End)
                {
                    point2 = GetCenterPointAtLength(retVal.Sta + smallStationStep);
                }

                SpaceXYZ directionVector = GeomUtility.SubXYZ(point2, point1);

                SpaceXYZ i, j, bottom, transformation;
                // Rebuilds the edges, bottom point and transformation at right angle to that
                // chord, keeping the interpolated widths and slopes.
                CrossSectionHelper.RotationCrossSection(retVal.CenterPoint, directionVector,
                    retVal.LeftWidth, retVal.LeftSlope,
                    retVal.RightWidth, retVal.RightSlope,
                    -Math.PI / 2,
                    out i, out j, out bottom, out transformation);

                retVal.BottomPoint = bottom;
                retVal.LeftPoint = i;
                retVal.RotationAngleRad = Math.PI / 2;
                retVal.RightPoint = j;
                retVal.TransformationVector = transformation;
                // Sta is overwritten with the requested station, since CalculateCS set it from the
                // centre point's length.
                retVal.Sta = station;
                try
                {
                    CrossSection pre = null; CrossSection fol = null;
                    CrossSection left = null; CrossSection right = null;
                    // Looks up the stored section at the station, together with the two stored
                    // sections on each side of it.
                    CrossSection cs = FindCrossSectionAndNeighborsByStation(station, out pre, out fol, out left, out right);
                    //check if I found cros section
                    if (cs == null)
                    {
                        //check if find any left of right neighbor
                        if (pre == null)
                        {
                            //create left neighbor
                            pre = CalculateCrossSection(fol.Sta - (left.Sta - fol.Sta));
                        }
                        if (right == null)
                        {
                            //create right neighbor
                            right = CalculateCrossSection(left.Sta + (left.Sta - fol.Sta));
                        }
                        cs = CalculateCrossSectionByHermit(station, pre, fol, right, left);
                        retVal = cs;
                    }
                }
                catch (Exception exp)
                {
                    // Any exception in this block is discarded, and the section computed above
                    // stands.
                    exp.GetType();
                }
            }
            // Only the first result per station is cached, as a copy, so assigning fields on the
            // returned object does not touch the cache; the point objects themselves are shared.
            if (retVal != null && GetGeneratedCorssSectionByStation(station) == null)
            {
                GeneratedCorssSection.Add(CopyCorssSection(retVal));
            }
            return retVal;
        }


        /// <summary>
        /// Code for GetCrossSection2(double station, double skewAngle) of this class
        /// </summary>
        private CrossSection[] CalculateCrossSection2(double station, double skewAngle)
        {
            // Cached array for this station and skew, matched through the middle section's
            // rotation angle of PI/2 + skew.
            CrossSection[] retVal = GetGeneratedCrossSectionArrayByStationAndSKewAngle(station, skewAngle);
            if (retVal != null)
            {
                return retVal;
            }
            else
            {
            retVal = new CrossSection[3];
            // The rotation stored on the middle is measured from the alignment, so a skew of 0
            // corresponds to PI/2.
            double newRotationAngle = skewAngle + Math.PI / 2;
            // The square section is the starting point. It is a fresh object or a copy, so the
            // changes below leave the square cache entry alone.
            CrossSection orginalCS = CalculateCrossSection(station);
            retVal[1] = orginalCS;
            //direction vector remains the same for all points
            SpaceXYZ directionVectorLeft = GeomUtility.SubXYZ(orginalCS.LeftPoint, orginalCS.CenterPoint);
            // Plan-view directions from the square centre to each edge serve as the zero-skew
            // references for the oriented angles.
            SpaceXYZ directionVectorLeftZeroZ = new SpaceXYZ(directionVectorLeft.X, directionVectorLeft.Y, 0);
            SpaceXYZ directionVectorRight = GeomUtility.SubXYZ(orginalCS.RightPoint, orginalCS.CenterPoint);
            SpaceXYZ directionVectorRightZeroZ = new SpaceXYZ(directionVectorRight.X, directionVectorRight.Y, 0);

            // With a skew near 0, the array holds only the square middle, with null neighbours.
            if (Math.Abs(skewAngle) > Constants.DeltaInDoubleComparsion)//if not 0
            {
                double slopeLeft, offsetLeft;
                if (skewAngle > 0)
                {
                    //find closest vertical surface left, do a bisection method
                    double newStation = orginalCS.LeftWidth * 1;
                    // Positive skew: the left edge is searched forward, starting one left width
                    // ahead, so a 6 m left width puts the first probe at station + 6.
                    CrossSection crossS = CalculateCrossSection(station + newStation);
                    SpaceXYZ newTempVecLeft = GeomUtility.SubXYZ(crossS.LeftPoint, orginalCS.CenterPoint);
                    SpaceXYZ newTempVecLeftZero = new SpaceXYZ(newTempVecLeft.X, newTempVecLeft.Y, 0);
                    // OrientedAngleBetweenVect gives the signed plan angle from the square left
                    // direction to the vector from the centre to the probe's left edge.
                    double angle = GeomUtility.OrientedAngleBetweenVect(directionVectorLeftZeroZ, newTempVecLeftZero);
                    double deltaAngle = Constants.DeltaInDoubleComparsion;
                    while (Math.Abs(skewAngle - angle) > deltaAngle)
                    {
                        // An overshoot halves the step and moves back by it; an angle still short
                        // moves on by the current step.
                        if (angle > skewAngle)
                        {
                            newStation /= 2;
                            crossS = CalculateCrossSection(crossS.Sta - newStation);
                        }
                        else
                        {
                            crossS = CalculateCrossSection(crossS.Sta + newStation);
                        }
                        newTempVecLeft = GeomUtility.SubXYZ(crossS.LeftPoint, orginalCS.CenterPoint);
                        newTempVecLeftZero = new SpaceXYZ(newTempVecLeft.X, newTempVecLeft.Y, 0);
                        angle = GeomUtility.OrientedAngleBetweenVect(directionVectorLeftZeroZ, newTempVecLeftZero);
                        // The loop also stops when the angle reaches PI/2 or the step falls below
                        // DeltaInDoubleComparsion, so a skew that cannot be matched ends with the
                        // last probe.
                        if (Math.Abs(Math.PI / 2 - angle) < deltaAngle || Math.Abs(newStation) < deltaAngle)
                        {
                            break;
                        }
                    }
                    //set the length for slope calculation
                    offsetLeft = GeomUtility.GetLength(newTempVecLeftZero);
                    // The slope is the percent drop from the centre to the found edge over its
                    // plan distance: centre Z 50, edge Z 49.6 and a distance of 8 give 5.
                    slopeLeft = -(((crossS.LeftPoint.Z ?? 0) - (orginalCS.CenterPoint.Z ?? 0)) / offsetLeft * 100);
                    //find clossest right surface vertical, do a bisection method
                    double newRightStation = orginalCS.RightWidth * 1;
                    // The right edge is searched backward, starting one right width before the
                    // station, with the moves reversed.
                    CrossSection crossSRight = CalculateCrossSection(station - newRightStation);
                    SpaceXYZ newTempVecRight = GeomUtility.SubXYZ(crossSRight.RightPoint, orginalCS.CenterPoint);
                    SpaceXYZ newTempVecRightZero = new SpaceXYZ(newTempVecRight.X, newTempVecRight.Y, 0);
                    double angle2 = GeomUtility.OrientedAngleBetweenVect(directionVectorRightZeroZ, newTempVecRightZero);
                    while (Math.Abs(skewAngle - angle2) > deltaAngle)
                    {
                        if (angle2 > skewAngle)
                        {
                            newRightStation /= 2;
                            crossSRight = CalculateCrossSection(crossSRight.Sta + newRightStation);
                        }
                        else
                        {
                            crossSRight = CalculateCrossSection(crossSRight.Sta - newRightStation);
                        }
                        newTempVecRight = GeomUtility.SubXYZ(crossSRight.RightPoint, orginalCS.CenterPoint);
                        newTempVecRightZero = new SpaceXYZ(newTempVecRight.X, newTempVecRight.Y, 0);
                        angle2 = GeomUtility.OrientedAngleBetweenVect(directionVectorRightZeroZ, newTempVecRightZero);
                        if (Math.Abs(Math.PI / 2 - angle2) < deltaAngle || Math.Abs(newRightStation) < deltaAngle)
                        {
                            break;
                        }
                    }

                    // The section further along the station becomes index 2 and the other one
                    // index 0.
                    if (crossS.Sta > crossSRight.Sta)
                    {
                        retVal[2] = crossS;
                        retVal[0] = crossSRight;
                    }
                    else
                    {
                        retVal[0] = crossS;
                        retVal[2] = crossSRight;
                    }
                    //set the length for slope calculation 
                    //from the bisection we have the vertical surfaces for the point (called crossSRight)
                    double offsetRight = GeomUtility.GetLength(newTempVecRightZero);
                    // The right slope uses the same formula with the right edge that was found.
                    double slopeRight = -(((crossSRight.RightPoint.Z ?? 0) - (orginalCS.CenterPoint.Z ?? 0)) / offsetRight * 100);
                    //set the value for the vertical surface slope:
                    SpaceXYZ transInV = CrossSectionHelper.Rotate(new SpaceXYZ(1, 0, 0), orginalCS.TransformationVector);
                    SpaceXYZ i, j, bottom, transformation;
                    // The unit X axis, rotated by the square section's transformation, is the
                    // direction for rebuilding the middle at -newRotationAngle with the new
                    // offsets and slopes.
                    CrossSectionHelper.RotationCrossSection(orginalCS.CenterPoint, transInV,
                        offsetLeft, slopeLeft, offsetRight, slopeRight, -newRotationAngle,
                        out i, out j, out bottom, out transformation);

                    // The middle section, already held in retVal[1], is updated in place with the
                    // skewed geometry.
                    orginalCS.BottomPoint = bottom;
                    orginalCS.LeftPoint = i;
                    orginalCS.LeftSlope = slopeLeft;
                    orginalCS.LeftWidth = offsetLeft;
                    orginalCS.RotationAngleRad = newRotationAngle;
                    orginalCS.RightPoint = j;
                    orginalCS.RightSlope = slopeRight;
                    orginalCS.RightWidth = offsetRight;
                    orginalCS.TransformationVector = transformation;
                    orginalCS.Sta = station;
                }
                else // for negative angle
                {
                    //find closest vertical surface right, do a bisection method
                    double newStation = orginalCS.RightWidth * 1; //adjust the start state
                    // Negative skew mirrors the search: crossS and newTempVecLeft follow the right
                    // edge forward, while crossSRight and newTempVecRight follow the left edge
                    // backward.
                    CrossSection crossS = CalculateCrossSection(station + newStation);
                    SpaceXYZ newTempVecLeft = GeomUtility.SubXYZ(crossS.RightPoint, orginalCS.CenterPoint);
                    SpaceXYZ newTempVecLeftZero = new SpaceXYZ(newTempVecLeft.X, newTempVecLeft.Y, 0);
                    double angle = GeomUtility.OrientedAngleBetweenVect(directionVectorRightZeroZ, newTempVecLeftZero);
                    while (Math.Abs(skewAngle - angle) > Constants.DeltaInDoubleComparsion)
                    {
                        // The comparisons are flipped for the negative angle, with the same
                        // halving on overshoot.
                        if (angle < skewAngle)
                        {
                            newStation /= 2;
                            crossS = CalculateCrossSection(crossS.Sta - newStation);
                        }
                        else
                        {
                            crossS = CalculateCrossSection(crossS.Sta + newStation);
                        }
                        newTempVecLeft = GeomUtility.SubXYZ(crossS.RightPoint, orginalCS.CenterPoint);
                        newTempVecLeftZero = new SpaceXYZ(newTempVecLeft.X, newTempVecLeft.Y, 0);
                        angle = GeomUtility.OrientedAngleBetweenVect(directionVectorRightZeroZ, newTempVecLeftZero);
                        if (Math.Abs(Math.PI / 2 - angle) < Constants.DeltaInDoubleComparsion || Math.Abs(newStation) < Constants.DeltaInDoubleComparsion)
                        {
                            break;
                        }
                    }
                    //set the length for slope calculation
                    double offsetRight = GeomUtility.GetLength(newTempVecLeftZero);
                    // The right slope comes from the right edge found by the first search.
                    double slopeRight = -(((crossS.RightPoint.Z ?? 0) - (orginalCS.CenterPoint.Z ?? 0)) / offsetRight * 100);
                    //find clossest left surface vertical, do a bisection method
                    double newRightStation = orginalCS.LeftWidth * 1;
                    CrossSection crossSRight = CalculateCrossSection(station - newRightStation);
                    SpaceXYZ newTempVecRight = GeomUtility.SubXYZ(crossSRight.LeftPoint, orginalCS.CenterPoint);
                    SpaceXYZ newTempVecRightZero = new SpaceXYZ(newTempVecRight.X, newTempVecRight.Y, 0);
                    double angle2 = GeomUtility.OrientedAngleBetweenVect(directionVectorLeftZeroZ, newTempVecRightZero);
                    while (Math.Abs(skewAngle - angle2) > Constants.DeltaInDoubleComparsion)
                    {
                        // Flipped comparisons for the backward search on the left edge.
                        if (angle2 < skewAngle)
                        {
                            newRightStation /= 2;
                            crossSRight = CalculateCrossSection(crossSRight.Sta + newRightStation);
                        }
                        else
                        {
                            crossSRight = CalculateCrossSection(crossSRight.Sta - newRightStation);
                        }
                        newTempVecRight = GeomUtility.SubXYZ(crossSRight.LeftPoint, orginalCS.CenterPoint);
                        newTempVecRightZero = new SpaceXYZ(newTempVecRight.X, newTempVecRight.Y, 0);
                        angle2 = GeomUtility.OrientedAngleBetweenVect(directionVectorLeftZeroZ, newTempVecRightZero);
                        if (Math.Abs(Math.PI / 2 - angle2) < Constants.DeltaInDoubleComparsion || Math.Abs(newRightStation) < Constants.DeltaInDoubleComparsion)
                        {
                            break;
                        }
                    }

                    if (crossS.Sta > crossSRight.Sta)
                    {
                        retVal[2] = crossS;
                        retVal[0] = crossSRight;
                    }
                    else
                    {
                        retVal[0] = crossS;
                        retVal[2] = crossSRight;
                    }
                    //set the length for slope calculation 
                    offsetLeft = GeomUtility.GetLength(newTempVecRightZero);
                    // The left slope comes from the left edge found by the second search.
                    slopeLeft = -(((crossSRight.LeftPoint.Z ?? 0) - (orginalCS.CenterPoint.Z ?? 0)) / offsetLeft * 100);
                    //set the value for the vertical surface slope:
                    SpaceXYZ transInV = CrossSectionHelper.Rotate(new SpaceXYZ(1, 0, 0), orginalCS.TransformationVector);
                    SpaceXYZ i, j, bottom, transformation;
                    CrossSectionHelper.RotationCrossSection(orginalCS.CenterPoint, transInV,
                        offsetLeft, slopeLeft, offsetRight, slopeRight, -newRotationAngle,
                        out i, out j, out bottom, out transformation);

                    orginalCS.BottomPoint = bottom;
                    orginalCS.LeftPoint = i;
                    orginalCS.LeftSlope = slopeLeft;
                    orginalCS.LeftWidth = offsetLeft;
                    orginalCS.RotationAngleRad = newRotationAngle;
                    orginalCS.RightPoint = j;
                    orginalCS.RightSlope = slopeRight;
                    orginalCS.RightWidth = offsetRight;
                    orginalCS.TransformationVector = transformation;
                    orginalCS.Sta = station;
                }
            }
            // Cached as a copy when the middle exists and no entry matches yet.
            if (retVal[1] != null && GetGeneratedCrossSectionArrayByStationAndSKewAngle(station, skewAngle) == null)
            {
                GeneratedCorssSectionRotated.Add(CopyCorssSection(retVal));
            }
            return retVal;
        }
        }

        /// <summary>
        /// Scans the stored sections in order for one within DeltaInDoubleComparsion of the
        /// station, or the first one above it. With stations 0, 10, 20, 30 and station 15, the scan
        /// stops at 20: left is 20, right 30, fol 10 and pre 0, and the section at 20 is returned
        /// because curr holds the last section examined.
        /// </summary>
        private CrossSection FindCrossSectionAndNeighborsByStation(double station,
            out CrossSection pre, out CrossSection fol, out CrossSection left, out CrossSection right)
        {
            CrossSection curr = null;
            pre = null;
            fol = null;
            left = null;
            right = null;

            int index = -1, indexOfEqual = -1;
            for (int i = 0; i < FullCrossSections.Count; i++)
            {
                curr = FullCrossSections[i];
                if (Math.Abs(curr.Sta - station) < Constants.DeltaInDoubleComparsion)
                {
                    indexOfEqual = i;
                    break;
                }
                if (curr.Sta > station)
                {
                    index = i;
                    break;
                }
            }
            // An exact match at station 10 returns the section at 10 and leaves all four
            // neighbours null.
            if (indexOfEqual > -1)
            {
                curr = FullCrossSections[indexOfEqual];
            }
            else
            {
                //Found the end point
                if (index > -1)
                    left = FullCrossSections[index];

                if (index + 1 < FullCrossSections.Count)
                    right = FullCrossSections[index + 1];
                if (index > 0)
                    fol = FullCrossSections[index - 1];
                if (index > 1)
                    pre = FullCrossSections[index - 2];
            }

            return curr;
        }

        /// <summary>
        /// Hermite.GetValue gives each width and slope at the station from four station/value
        /// pairs. The result is then placed as in the interpolated case, at right angle to the
        /// chord through centre points 0.005 on either side.
        /// </summary>
        private CrossSection CalculateCrossSectionByHermit(
            double station, CrossSection previous, CrossSection next,
            CrossSection pointLeft, CrossSection pointRight)
        {
            //find left offset and left slope
            double leftOffset = Hermite.GetValue(station,
                previous.Sta, previous.LeftWidth,
                next.Sta, next.LeftWidth,
                pointRight.Sta, pointRight.LeftWidth,
                pointLeft.Sta, pointLeft.LeftWidth
                );
            double rightOffset = Hermite.GetValue(station,
                previous.Sta, previous.RightWidth,
                next.Sta, next.RightWidth,
                pointRight.Sta, pointRight.RightWidth,
                pointLeft.Sta, pointLeft.RightWidth
                );
            double leftSlope = Hermite.GetValue(station,
                previous.Sta, previous.LeftSlope,
                next.Sta, next.LeftSlope,
                pointRight.Sta, pointRight.LeftSlope,
                pointLeft.Sta, pointLeft.LeftSlope
                );
            double rightSlope = Hermite.GetValue(station,
                previous.Sta, previous.RightSlope,
                next.Sta, next.RightSlope,
                pointRight.Sta, pointRight.RightSlope,
                pointLeft.Sta, pointLeft.RightSlope
                );
            // The PGL offset is set to 0 for this estimate.
            CrossSection retVal = new CrossSection(station, leftOffset, rightOffset, leftSlope, rightSlope, 0);
            //set of delta between two  points for calculation
            double smallStationStep = 0.005;
            SpaceXYZ point1 = retVal.CenterPoint;
            if (retVal.Sta - smallStationStep > Start)
            {
                point1 = GetCenterPointAtLength(retVal.Sta - smallStationStep);
            }

            SpaceXYZ point2 = retVal.CenterPoint;
            if (retVal.Sta + smallStationStep < End)
            {
                point2 = GetCenterPointAtLength(retVal.Sta + smallStationStep);
            }

            SpaceXYZ directionVector = GeomUtility.SubXYZ(point2, point1);

            SpaceXYZ i, j, bottom, transformation;
            CrossSectionHelper.RotationCrossSection(retVal.CenterPoint, directionVector,
                retVal.LeftWidth, retVal.LeftSlope,
                retVal.RightWidth, retVal.RightSlope,
                -Math.PI / 2,
                out i, out j, out bottom, out transformation);

            retVal.BottomPoint = bottom;
            retVal.LeftPoint = i;
            retVal.RotationAngleRad = Math.PI / 2;
            retVal.RightPoint = j;
            retVal.TransformationVector = transformation;
            retVal.Sta = station;
            return retVal;
        }

        /// <summary>
        /// Find a copy of an already generated cross section at the station
        /// </summary>
        private CrossSection GetGeneratedCorssSectionByStation(double station)
        {
            // Linear scan: the first cached section within 1E-6 of the station is returned as a
            // copy, or null if none matches.
            CrossSection retVal = null;
            foreach (CrossSection cs in GeneratedCorssSection)
            {
                if (Math.Abs(cs.Sta - station) < 1E-6)
                {
                    retVal = CopyCorssSection(cs);
                    break;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Find a copy of already generated cross sections at the station and skew angle
        /// </summary>
        private CrossSection[] GetGeneratedCrossSectionArrayByStationAndSKewAngle(double station, double skewAngle)
        {
            CrossSection[] retVal = null;
            // Rotation angle to look for: a skew of 0.2 gives PI/2 + 0.2, about 1.7708.
            double rotationAngle = Math.PI / 2 + skewAngle;
            foreach (CrossSection[] csArray in GeneratedCorssSectionRotated)
            {
                CrossSection cs = csArray[1];
                if (Math.Abs(cs.Sta - station) < 1E-6 && Math.Abs(cs.RotationAngleRad - rotationAngle) < 1E-6)
                {
                    retVal = CopyCorssSection(csArray);
                    break;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Create deep copy of cross section
        /// </summary>
        /// <param name="origin">porigon cross sections</param>
        /// <returns></returns>
        private CrossSection CopyCorssSection(CrossSection origin)
        {
            // Copies points, offsets, slopes, PGL offset, parent, rotation, station and
            // transformation. The SpaceXYZ points are shared by reference, and members not listed
            // here, such as LeftWidth, RightWidth, Type and StaName, are not assigned.
            CrossSection retVal = new CrossSection();
            retVal.BottomPoint = origin.BottomPoint;
            retVal.CenterPoint = origin.CenterPoint;
            retVal.LeftOffset = origin.LeftOffset;
            retVal.LeftPoint = origin.LeftPoint;
            retVal.LeftSlope = origin.LeftSlope;
            retVal.ParentAlignment = origin.ParentAlignment;
            retVal.PglOffset = origin.PglOffset;
            retVal.RightOffset = origin.RightOffset;
            retVal.RightPoint = origin.RightPoint;
            retVal.RightSlope = origin.RightSlope;
            retVal.RotationAngleRad = origin.RotationAngleRad;
            retVal.Sta = origin.Sta;
            retVal.TransformationVector = origin.TransformationVector;
            return retVal;
        }

        private CrossSection[] CopyCorssSection(CrossSection[] origin)
        {
            // Neighbours are copied only when present; the middle entry must be non-null.
            CrossSection[] retVal = new CrossSection[3];
            if (origin[0] != null)
            {
                retVal[0] = CopyCorssSection(origin[0]);
            }
            retVal[1] = CopyCorssSection(origin[1]);
            if (origin[2] != null)
            {
                retVal[2] = CopyCorssSection(origin[2]);
            }
            return retVal;
        }

        /// <summary>
        /// Re-rotates a section by its own RotationAngleRad, using the chord between profile points
        /// 0.005 before and after its station as the direction. Returns a new section with the new
        /// edges, bottom point and transformation.
        /// </summary>
        private CrossSection MakeRotationAroundHorizontal(CrossSection cs)
        {
            SpaceXYZ center = GetPointAtLength(cs.Sta, this.VerticalProfile);
            double delta = 5E-3;
            SpaceXYZ helpPoint1 = center;
            // Near Start or End, the centre point replaces the helper point that would fall
            // outside the part.
            if (cs.Sta - delta > Start)
            {
                helpPoint1 = GetPointAtLength(cs.Sta - delta, VerticalProfile);
            }
            SpaceXYZ helpPoint2 = center;
            if (cs.Sta + delta < End)
            {
                helpPoint2 = GetPointAtLength(cs.Sta + delta, VerticalProfile);
            }
            SpaceXYZ directionVector = GeomUtility.SubXYZ(helpPoint2, helpPoint1);

            SpaceXYZ i, j, bottom, normalRotationVector;
            // The rotation is centred on cs.CenterPoint; the centre computed above serves only as
            // a fallback for the helper points.
            CrossSectionHelper.RotationCrossSection(cs.CenterPoint, directionVector,
                cs.LeftWidth, cs.LeftSlope, cs.RightWidth, cs.RightSlope, -cs.RotationAngleRad,
                out i, out j, out bottom, out normalRotationVector);


            CrossSection retVal = new CrossSection();
            retVal.BottomPoint = bottom;
            retVal.CenterPoint = cs.CenterPoint;
            retVal.LeftOffset = cs.LeftOffset;
            retVal.LeftPoint = i;
            retVal.LeftSlope = cs.LeftSlope;
            retVal.ParentAlignment = cs.ParentAlignment;
            retVal.PglOffset = cs.PglOffset;
            retVal.RightOffset = cs.RightOffset;
            retVal.RightPoint = j;
            retVal.RightSlope = cs.RightSlope;
            retVal.RotationAngleRad = cs.RotationAngleRad;
            retVal.Sta = cs.Sta;
            retVal.StaName = cs.StaName;
            retVal.TransformationVector = normalRotationVector;
            retVal.Type = cs.Type;
            return retVal;
        }
        
        #endregion

        #region Help struct for hash
        /// <summary>
        /// Dictionary key of station and angle that compares both within DeltaInDoubleComparsion.
        /// It is Serializable because the _crossSections dictionary holding it is serialized with
        /// the part.
        /// </summary>
        [Serializable]
        private class Ek_ExStatSta : IEquatable<Ek_ExStatSta>
        {
            private double _ekStat;
            private double _ekAngl;

            public Ek_ExStatSta(double length, double angleRad)
            {
                _ekStat = length;
                _ekAngl = angleRad;
            }

            public double EkStat()
            {
                return _ekStat;
            }

            public double EkAngl()
            {
                return _ekAngl;
            }

            /// <summary>
            /// Casts and compares; an object of another type throws InvalidCastException.
            /// </summary>
            public override bool Equals(object oref)
            {
                return Equals((Ek_ExStatSta)oref);
            }

            /// <summary>
            /// A constant hash keeps any two keys that Equals treats as equal in the same bucket,
            /// so lookups rest on the tolerance test, and each lookup compares against every stored
            /// key.
            /// </summary>
            public override int GetHashCode()
            {
                return 0;
            }

            /// <summary>
            /// Equal when both station and angle differ by less than DeltaInDoubleComparsion; a
            /// null argument throws NullReferenceException.
            /// </summary>
            public bool Equals(Ek_ExStatSta cmp)
            {
                if (Math.Abs(this.EkStat() - cmp.EkStat()) < Constants.DeltaInDoubleComparsion
                    && Math.Abs(this.EkAngl() - cmp.EkAngl()) < Constants.DeltaInDoubleComparsion)
                {
                    return true;
                }
                return false;
            } //end of Equals(Ek_ExStatSta cmp) method.
        } //end of private class Ek_ExStatSta : IEquatable<Ek_ExStatSta>.
        #endregion
    }
}
