/*
 * Represents one stretch of a parent Alignment, from Start to End, with its own horizontal
 * elements, vertical and topology profile element lists, and cross sections. GetProfile copies the
 * parent's profile elements that overlap the stretch, clips the end elements and re-links their
 * points; the Define and Get…Points methods build on it. The Adjust methods keep lengths
 * consistent in both directions: AdjustProfile fits the vertical and topology profiles to the
 * horizontal Length, while AdjustHorizontalProfile fits the horizontal elements to the vertical
 * profile's length. Both finish with AdjustCrossSections. Cross sections can also be imported from
 * a tab-separated text file, with problems reported through caller-supplied error and warning
 * lists.
 */
using System;
using System.IO;
using System.Collections.Generic;
using RoadDataModel.Common;
using RoadDataModel.Curves.Vertical;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Road
{
    /// <summary>
    /// The constructor sets Length to End minus Start, but later methods assign Start, End and
    /// Length separately, so keeping them consistent is up to each method.
    /// </summary>
    [Serializable]
    public class AlignmentPart : BaseAlignment
    {
        #region Members

        #region Private Members

        /// <summary>
        /// Backing field for ObjectName; only read and written through that property.
        /// </summary>
        private string mOjectName;
        /// <summary>
        /// Must be set before GetProfile or GetTrimDescriptor runs, because both dereference it and
        /// its ParentRoad without a null check.
        /// </summary>
        private Alignment mParentAlignment;
        private string mName;
        /// <summary>
        /// Stays null until DefineVerticalProfile runs. AdjustHorizontalProfile throws while it is
        /// null, and AdjustProfile treats null as "not yet defined".
        /// </summary>
        private List<RoadDataModel.Curves.Vertical.IVerticalElement> mVProfile;
        /// <summary>
        /// Topology counterpart of mVProfile. MeasureVerticalHeight returns null while it is null.
        /// </summary>
        private List<RoadDataModel.Curves.Vertical.IVerticalElement> mTProfile;
        private CrossSectionCollection mCrossSections;
        private double mEnd;
        /// <summary>
        /// When true, DefineVerticalProfile fits the freshly fetched profile to Length at once.
        /// AdjustProfile sets it when it finds no vertical profile yet.
        /// </summary>
        private bool mAlignmentOtherThanVerticalProfile = false;
        /// <summary>
        /// Same role as the vertical flag, for DefineTopologyProfile and AdjustTopologyProfile.
        /// </summary>
        private bool mAlignmentOtherThanTopologyProfile = false;
        /// <summary>
        /// Set to true by AdjustProfile, AdjustVerticalProfile and the add/delete element methods.
        /// Nothing here resets it.
        /// </summary>
        private bool mModified = false;
        private bool mIsHorizontal = false;


        /// <summary>
        /// -1 means no group or profile is selected. GetProfile returns an empty list for -1, and
        /// AdjustTopologyProfile does nothing while either topology index is -1.
        /// </summary>
        private int mVerticalGroupIndex = -1;
        private int mVerticalProfileIndex = -1;
        private int mTopologyGroupIndex = -1;
        private int mTopologyProfileIndex = -1;

        #endregion

        #endregion
        
        
        #region Properties

        /// <summary>
        /// Copied into the TrimDescriptor built by GetTrimDescriptor.
        /// </summary>
        public bool IsHorizontal { get { return mIsHorizontal; } set { mIsHorizontal = value; } }

        public string ObjectName
        {
            get
            {
                return mOjectName;
            }
            set
            {
                mOjectName = value;
            }
        }

        public bool Modified
        {
            get
            {
                return mModified;
            }
            set
            {
                mModified = value;
            }

        }

        public Alignment ParentAlignment { get { return mParentAlignment; } set { mParentAlignment = value; } }
        /// <summary>
        /// Setting End does not update Length or Start.
        /// </summary>
        public double End { get { return mEnd; } set { mEnd = value; } }
        public string Name { get { return mName; } set { mName = value; } }

        public bool AlignmentOtherThanVerticalProfile
        {
            get
            {
                return mAlignmentOtherThanVerticalProfile;
            }
            set
            {
                mAlignmentOtherThanVerticalProfile = value;
            }
        }

        public bool AlignmentOtherThanTopologyProfile
        {
            get
            {
                return mAlignmentOtherThanTopologyProfile;
            }
            set
            {
                mAlignmentOtherThanTopologyProfile = value;
            }
        }

        public int VerticalGroupIndex
        {
            get
            {
                return mVerticalGroupIndex;
            }
            set
            {
                mVerticalGroupIndex = value;
            }
        }

        public int VerticalProfileIndex
        {
            get
            {
                return mVerticalProfileIndex;
            }
            set
            {
                mVerticalProfileIndex = value;
            }
        }

        public int TopologyGroupIndex
        {
            get
            {
                return mTopologyGroupIndex;
            }
            set
            {
                mTopologyGroupIndex = value;
            }
        }

        public int TopologyProfileIndex
        {
            get
            {
                return mTopologyProfileIndex;
            }
            set
            {
                mTopologyProfileIndex = value;
            }
        }

        public List<RoadDataModel.Curves.Vertical.IVerticalElement> VerticalProfile
        {
            get
            {
                return mVProfile;
            }
            set
            {
                mVProfile = value;
            }
        }

        public List<RoadDataModel.Curves.Vertical.IVerticalElement> TopologyProfile
        {
            get
            {
                return mTProfile;
            }
            set
            {
                mTProfile = value;
            }
        }

        /// <summary>
        /// The cross sections of this part. AdjustCrossSections keeps them within Start..End, give
        /// or take the comparison delta.
        /// </summary>
        public CrossSectionCollection CrossSections { get { return mCrossSections; } set { mCrossSections = value; } }

        #endregion


        #region Constructors
        /// <summary>
        /// Example: start 100 and end 250 give Length 150. The profiles are left null on purpose,
        /// so Define…Profile and AdjustProfile can tell "not defined" apart from "empty". The
        /// horizontal profile starts as an empty list.
        /// </summary>
        public AlignmentPart(double start, double end) : base()
        {
            base.m_Start = start;
            this.mEnd = end;
            base.m_length = end - start;
            this.mCrossSections = new CrossSectionCollection();
            this.mVProfile = null;
            this.mTProfile = null;
            this.m_horizontalProfile = new List<RoadDataModel.Curves.Horizontal.IHorizontalElement>();
        }
        #endregion

        #region Methods

        #region Private Methods
        /// <summary>
        /// Reuses the caller's list by clearing it, rather than allocating a new one. Because the
        /// Define methods pass the current profile field, that same list object keeps being the
        /// profile. Elements are cloned, so clipping them never changes the parent alignment.
        /// </summary>
        private List<RoadDataModel.Curves.Vertical.IVerticalElement> GetProfile(int groupIndex, int elementIndex, List<RoadDataModel.Curves.Vertical.IVerticalElement> list)
        {
            if (list != null)
            {
                list.Clear();
            }
            else
            {
                list = new List<RoadDataModel.Curves.Vertical.IVerticalElement>();
            }

            // A profile with either index unset becomes an empty list, not null. That means
            // GetProfileLength reports 0 for it instead of null.
            if (groupIndex == -1 || elementIndex == -1)
            {
                return list;
            }

            // Indices index straight into the parent's VerticalProfile groups and
            // ProfileAlignments, so out-of-range values throw.
            foreach (RoadDataModel.Curves.Vertical.IVerticalElement el in this.ParentAlignment.VerticalProfile[groupIndex].ProfileAlignments[elementIndex].VerticalProjection)
            {
                // The three tests keep the element that contains Start, elements lying fully
                // inside Start..End, and the element that contains End. Example: with Start 100,
                // End 250 and elements 0–120, 120–200, 200–300 and 300–400, the first three are
                // kept. An element that only touches Start at its end X also passes the first
                // test.
                if (this.m_Start >= el.StartPoint.X && el.EndPoint.X >= this.m_Start)
                {
                    RoadDataModel.Curves.Vertical.IVerticalElement newEl = (RoadDataModel.Curves.Vertical.IVerticalElement)el.Clone();
                    list.Add(newEl);
                }
                else if (this.m_Start <= el.StartPoint.X && this.End >= el.EndPoint.X)
                {
                    RoadDataModel.Curves.Vertical.IVerticalElement newEl = (RoadDataModel.Curves.Vertical.IVerticalElement)el.Clone();
                    list.Add(newEl);
                }
                else if (el.StartPoint.X <= this.End && el.EndPoint.X >= this.End)
                {
                    RoadDataModel.Curves.Vertical.IVerticalElement newEl = (RoadDataModel.Curves.Vertical.IVerticalElement)el.Clone();
                    list.Add(newEl);
                }
            }

            if(list.Count > 0 )
            {
                bool changed = false;
                // Only a VerticalLine or VerticalArc at the head is clipped. Any other element
                // type is kept whole.
                if (list[0]  is RoadDataModel.Curves.Vertical.VerticalLine || list[0] is RoadDataModel.Curves.Vertical.VerticalArc)
                {
                    // The elevation is taken from the list before any point is moved, so the new
                    // start keeps the height the profile had at Start.
                    SpaceXYZ firstPoint= GetPointAtLength(this.m_Start, list);
                    // Clips only when Start lies past the element start by more than the
                    // comparison delta, so near-equal starts are left untouched.
                    if (firstPoint != null && this.m_Start > list[0].StartPoint.X && System.Math.Abs(this.m_Start - list[0].StartPoint.X) > Constants.DeltaInDoubleComparsion)
                    {
                        list[0].StartPoint.X = this.m_Start;
                        list[0].StartPoint.Y = (double)firstPoint.Z;
                        changed = true;
                    }
                }

                // Mirror of the head clipping: the tail element's end is pulled back to End, with
                // Y set to the profile height there.
                if (list[list.Count - 1] is RoadDataModel.Curves.Vertical.VerticalLine || list[list.Count - 1] is RoadDataModel.Curves.Vertical.VerticalArc)
                {
                    SpaceXYZ lastPoint = GetPointAtLength(this.End, list);
                    if (lastPoint != null && this.End < list[list.Count - 1].EndPoint.X && System.Math.Abs(this.End - list[list.Count - 1].EndPoint.X) > Constants.DeltaInDoubleComparsion)
                    {
                        list[list.Count - 1].EndPoint.X = this.End;
                        list[list.Count - 1].EndPoint.Y = (double)lastPoint.Z;
                        changed = true;
                    }
                }

                // Stations are recomputed in a chain from Start. Example: clipped spans 100–120,
                // 120–200 and 200–250 get StartLength 100, 120 and 200; Length 20, 80 and 50; and
                // EndLength 120, 200 and 250.
                if (changed)
                {
                    // adjust  lenghts to make pop work
                    double start = this.m_Start;
                    foreach (RoadDataModel.Curves.Vertical.IVerticalElement element in list)
                    {
                        element.StartLength = start;
                        element.Length = element.EndPoint.X - element.StartPoint.X;
                        element.EndLength = start + element.Length;
                        start += element.Length;
                    }

                }
            }

            // Runs even when nothing was clipped, so the cloned points refer to their cloned
            // element and not to the parent's original.
            foreach (RoadDataModel.Curves.Vertical.IVerticalElement el in list)
            {
                el.StartPoint.VerticalSegment = el;
                el.EndPoint.VerticalSegment = el;
            }

            return list;
        }

        /// <summary>
        /// Null means the profile was never defined, and 0 means it is empty. Otherwise the result
        /// is the X span from the first start to the last end, so any gaps between elements count
        /// toward it.
        /// </summary>
        private double? GetProfileLength(List<RoadDataModel.Curves.Vertical.IVerticalElement> list)
        {
            if (list == null)
            {
                return null;
            }
            if (list.Count == 0)
            {
                return 0;
            }
            int listSize = list.Count;
            return (list[listSize - 1].EndPoint.X - list[0].StartPoint.X);
        }



        /// <summary>
        /// Expects six tab-separated fields: station, PGL offset, left offset, left slope, right
        /// offset and right slope. An optional seventh field holds a name. A wrong field count
        /// gives a warning carrying the line number and a null result. Each numeric field that
        /// fails to parse adds a warning and leaves that property as the new CrossSection had it.
        /// </summary>
        private CrossSection ParseCrossectionText(string text, List<RoadDataModel.Common.UserMessage> errors, List<RoadDataModel.Common.UserMessage> warnings, int line)
        {

            string[] splits = text.Split('\t');
            if (splits.Length != 6 && splits.Length != 7)
            {
                warnings.Add(new RoadDataModel.Common.UserMessage(
                               RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS,
                               new RoadDataModel.Common.MessageParam(line, RoadDataModel.Common.MessageParam.ParamType.String)));

                return null;
            }
            else
            {
                double sta = 0;
                double pglOffset = 0;
                double leftOffset = 0;
                double leftSlope = 0;
                double rightOffset = 0;
                double rightSlope = 0;

                CrossSection cs = new CrossSection();
                if (double.TryParse(splits[0], out sta))
                {
                    cs.Sta = sta;
                }
                else
                {
                    // The station warning quotes the line number, because no station is known yet.
                    // The later warnings quote cs.Sta, which may still hold its initial value if
                    // station parsing failed.
                    warnings.Add(new RoadDataModel.Common.UserMessage(
                                    RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS_STA,
                                    new RoadDataModel.Common.MessageParam(line, RoadDataModel.Common.MessageParam.ParamType.String)));
                }

                if (double.TryParse(splits[1], out pglOffset))
                {
                    cs.PglOffset = pglOffset;
                }
                else
                {
                    warnings.Add(new RoadDataModel.Common.UserMessage(
                                RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS_PGL,
                    new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                   
                }

                if (double.TryParse(splits[2], out leftOffset))
                {
                    cs.LeftOffset = leftOffset;
                }
                else
                {
                    warnings.Add(new RoadDataModel.Common.UserMessage(
                                    RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS_W1,
                                    new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                }
                if (double.TryParse(splits[3], out leftSlope))
                {
                    cs.LeftSlope  = leftSlope;
                }
                else
                {
                    warnings.Add(new RoadDataModel.Common.UserMessage(
                                    RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS_S1,
                                    new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                }


                if (double.TryParse(splits[4], out rightOffset))
                {
                    cs.RightOffset = rightOffset;
                }
                else
                {
                    warnings.Add(new RoadDataModel.Common.UserMessage(
                                    RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS_W2,
                                    new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                }

                if (double.TryParse(splits[5], out rightSlope))
                {
                    cs.RightSlope = rightSlope;
                }
                else
                {
                    warnings.Add(new RoadDataModel.Common.UserMessage(
                                    RoadDataModel.Resources.Strings.Texts.WA_UNABLE_TO_PARSE_CS_S2,
                                    new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                }

                // Without a name field, the name is the station's default ToString text, for
                // example "125.5".
                if (splits.Length == 7)
                {
                    cs.StaName = splits[6];
                }
                else
                {
                    cs.StaName = cs.Sta.ToString();
                }

                return cs;
            }
            
        }

        #endregion


        #region Public Methods

        

        /// <summary>
        /// Locates the road's position in the project's Roads list and the parent alignment's
        /// position in the road's Alignments list, so the descriptor identifies this part by index
        /// plus its station range.
        /// </summary>
        public TrimDescriptor GetTrimDescriptor()
        {
            double start = this.Start;
            double end =  this.End;
            RoadDefinition road = this.ParentAlignment.ParentRoad;
            int roadNbInProject = this.ParentAlignment.ParentRoad.ParentProject.Roads.IndexOf(road);
            int alignmentNbRoad = road.Alignments.IndexOf(this.ParentAlignment);
            TrimDescriptor trimDescriptor = new TrimDescriptor(roadNbInProject, alignmentNbRoad, start, end, this);
            trimDescriptor.IsHorizontal = this.IsHorizontal;
            return trimDescriptor;
        }
        /// <summary>
        /// Returns null for a null or empty collection. The step starts at Constants.DistanceStep,
        /// shrinks to the shortest element's length, is multiplied by 0.9 and raised to at least
        /// 0.1. The loop then advances by 0.9 of that step. Example: if the shortest element is 5
        /// long and DistanceStep is larger, dist is 4.5 and the stride is 4.05.
        /// </summary>
        public List<SpaceXYZ> GetProfilePoints(List<RoadDataModel.Curves.Vertical.IVerticalElement> collection)
        {
            if (collection == null || collection.Count == 0)
            {
                return null;
            }
            List<SpaceXYZ> points = new List<SpaceXYZ>();

            
            double startLength = collection[0].StartPoint.X;
            double endLength = collection[collection.Count - 1].EndPoint.X;
            double dist = Constants.DistanceStep;

            foreach (RoadDataModel.Curves.Vertical.IVerticalElement element in collection)
            {
                if (element.Length < dist)
                {
                    dist = element.Length;
                }
            }

            dist = dist * 0.9;
            if (dist < 0.1)
            {
                dist = 0.1;
            }
            while (startLength < endLength)
            {
                SpaceXYZ p = GetPointAtLength(startLength, collection);
                if (p != null)
                {
                    // X and Y are zeroed so that only Z, the elevation at that station, carries
                    // meaning in the sampled points.
                    p.X = p.Y = 0;
                    points.Add(p);
                }
                startLength += dist * 0.9;
            }

            // Adds the end station separately, because the stride rarely lands exactly on it.
            SpaceXYZ lastP = GetPointAtLength(endLength, collection);
            if (lastP != null)
            {
                lastP.X = lastP.Y = 0;
                points.Add(lastP);
            }
            return points;
        }

        /// <summary>
        /// The first line of the file is skipped as a header. A section is kept only if its station
        /// lies strictly between Start and End. Duplicates, judged by CrossSections.Contains, and
        /// out-of-range sections add warnings. Any exception adds one error naming the file, and
        /// sections added before the failure stay in place.
        /// </summary>
        public void ImportCrossections(string filePath, List<RoadDataModel.Common.UserMessage> errors, List<RoadDataModel.Common.UserMessage> warnings)
        {

            try
            {
                FileInfo file = new FileInfo(filePath);
                StreamReader sr = file.OpenText();
                string text = null;
                int line = 0;
                while ((text = sr.ReadLine()) != null)
                {
                    line++;
                    if (line == 1)
                    {
                        continue;
                    }

                    CrossSection cs = ParseCrossectionText(text, errors, warnings, line);
                    if (cs != null)
                    {
                        if (cs.Sta > this.Start && cs.Sta < this.End)
                        {
                            if (!CrossSections.Contains(cs))
                            {
                                CrossSections.Add(cs);
                            }
                            else
                            {
                                warnings.Add(new RoadDataModel.Common.UserMessage(
                                                RoadDataModel.Resources.Strings.Texts.ER_CROSSECTION_ALREADY_EXISTS,
                                                new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                            }
                        }
                        else
                        {
                            warnings.Add(new RoadDataModel.Common.UserMessage(
                                            RoadDataModel.Resources.Strings.Texts.WA_CROSSECTION_NOT_MATCH,
                                            new RoadDataModel.Common.MessageParam(cs.Sta, RoadDataModel.Common.MessageParam.ParamType.Station)));
                        }
                    }
                }
            }
            catch( Exception e )
            {
                e.ToString();
                errors.Add(new RoadDataModel.Common.UserMessage(
                                RoadDataModel.Resources.Strings.Texts.ER_UNABLE_TO_OPEN_CSFILE,
                                new RoadDataModel.Common.MessageParam(filePath)));
            }
        }


        /// <summary>
        /// Gives one point per cross section that has a point at its station. With getVertical the
        /// vertical profile is used; otherwise a null list is passed to the inherited
        /// GetPointAtLength. Each point is named with its station rounded to
        /// Constants.DoubleRoundValue digits.
        /// </summary>
        public List<SpaceXYZ> GetStationPoints(bool getVertical)
        {
            List<SpaceXYZ> points = new List<SpaceXYZ>();
            foreach (CrossSection cs in this.mCrossSections)
            {
                SpaceXYZ p = null;
                if (getVertical)
                {
                    p = GetPointAtLength(cs.Sta, this.mVProfile);
                }
                else
                {
                    p = GetPointAtLength(cs.Sta, null);
                }
                if (p != null)
                {
                    p.Name = Math.Round(cs.Sta, Constants.DoubleRoundValue).ToString();
                    points.Add(p);
                }
            }
            return points;
        }

        /// <summary>
        /// Both indices must be set; otherwise the current profile is left as it is. The fetched
        /// profile is fitted to Length only when AdjustProfile earlier found no profile to fit.
        /// </summary>
        public void DefineVerticalProfile(int verticalProfileIndex, int verticalProfileAlignmentIndex)
        {
            if (verticalProfileIndex != -1 && verticalProfileAlignmentIndex != -1)
            {
                this.mVProfile = GetProfile(verticalProfileIndex, verticalProfileAlignmentIndex, this.mVProfile);
                if (mAlignmentOtherThanVerticalProfile)
                {
                    AdjustVerticalProfile();
                }
            }
        }

        /// <summary>
        /// Proceeds when at least one index is not -1. If the other one is -1, GetProfile returns
        /// the cleared list and the topology profile becomes empty.
        /// </summary>
        public void DefineTopologyProfile(int topologyGroupIndex, int topologyProfileIndex)
        {
            if (topologyGroupIndex != -1 || topologyProfileIndex != -1)
            {
                this.mTProfile = GetProfile(topologyGroupIndex, topologyProfileIndex, this.mTProfile);
                if (mAlignmentOtherThanTopologyProfile)
                {
                    AdjustTopologyProfile();
                }
            }
        }

        /// <summary>
        /// Samples the horizontal alignment over Start to Start+Length through the base overload.
        /// </summary>
        public List<SpaceXYZ> GetMainAlignmentPoints()
        {
            return  GetMainAlignmentPoints(Start, Length + Start);
        }

        /// <summary>
        /// Re-fetches the vertical profile on every call, so it replaces mVProfile's contents as a
        /// side effect before sampling.
        /// </summary>
        public List<SpaceXYZ> GetMainProfilePoints(int verticalProfileIndex, int verticalAlignmentIntex)
        {
            DefineVerticalProfile(verticalProfileIndex, verticalAlignmentIntex);
            return GetProfilePoints(mVProfile);
        }

        #region Overriden methods

        /// <summary>
        /// The range is inclusive at both ends. Clones are returned, so callers cannot change this
        /// part's sections through the result.
        /// </summary>
        public override CrossSectionCollection GetCrossectionFromRange(double start, double end)
        {
            CrossSectionCollection collection = new CrossSectionCollection();
            foreach (CrossSection cs in this.mCrossSections)
            {
                if (cs.Sta >= start && cs.Sta <= end)
                {
                    collection.Add(cs.Clone());
                }
            }

            return collection;
        }

        #endregion


        /// <summary>
        /// Like GetMainProfilePoints, this re-fetches mTProfile before sampling it.
        /// </summary>
        public List<SpaceXYZ> GetTopologyProfilePoints(int topologyGroupIndex, int topologyProfileIndex)
        {
            DefineTopologyProfile(topologyGroupIndex, topologyProfileIndex);
            return GetProfilePoints(mTProfile);
        }

        public double? MeasureVerticalProfile()
        {
            return GetProfileLength(mVProfile);
        }

        public double? MeasureTopologyProfile()
        {
            return GetProfileLength(mTProfile);
        }

        /// <summary>
        /// Height of the vertical profile above the topology profile at one station. Example: Z
        /// values 512.3 and 508.1 give 4.2. Null if either profile has no point there or a Z is
        /// null.
        /// </summary>
        public double? MeasureVerticalHeight(double length)
        {
            if (this.m_horizontalProfile == null || this.mTProfile == null)
            {
                return null;
            }
            SpaceXYZ ves = GetPointAtLength(length, this.mVProfile);
            SpaceXYZ vet = GetPointAtLength(length, this.mTProfile);
            if (ves == null || vet == null)
            {
                return null;
            }
            double? Z1 = ves.Z;
            double? Z2 = vet.Z;
            if (Z1 != null && Z2 != null)
            {
                return ((double)Z1) - ((double)Z2);
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Fits each defined profile to the horizontal Length. For a profile that is still null it
        /// sets the flag instead, so the matching Define call adjusts it later. Cross sections are
        /// then brought into the new Start..End.
        /// </summary>
        public void AdjustProfile()
        {
            if(this.mVProfile == null)
            {
                this.AlignmentOtherThanVerticalProfile = true;
            }
            else
            {
                AdjustVerticalProfile();
            }
            if (this.mTProfile == null)
            {
                this.AlignmentOtherThanTopologyProfile = true;
            }
            else
            {
                AdjustTopologyProfile();
            }

            AdjustCrossSections();
            
            Modified = true;
        }

        /// <summary>
        /// Returns early, without setting Modified, when the lengths already agree within the
        /// delta. Example: Length 150 and a profile spanning 120 lead to ExtendProfile; a span of
        /// 180 leads to TrimProfile.
        /// </summary>
        private void AdjustVerticalProfile()
        {
            double? length = MeasureVerticalProfile();
            if (length != null)
            {
                double currentVerticalProfileLength = (double)length;
                if (System.Math.Abs(currentVerticalProfileLength - this.Length) < Constants.DeltaInDoubleComparsion)
                {
                    return;
                }
                // extend profile
                if (currentVerticalProfileLength < this.Length)
                {
                    ExtendProfile(this.Length, this.VerticalProfile);
                }
                // trim profile
                else
                {
                    TrimProfile(this.Length, this.VerticalProfile);
                }
            }
            Modified = true;
        }

        /// <summary>
        /// Runs only when both topology indices are set. Unlike the vertical version, it never sets
        /// Modified.
        /// </summary>
        public void AdjustTopologyProfile()
        {
            if (this.TopologyGroupIndex != -1 && this.TopologyProfileIndex != -1)
            {
                double? length = MeasureTopologyProfile();
                if (length != null)
                {
                    double currentVerticalProfileLength = (double)length;
                    if (System.Math.Abs(currentVerticalProfileLength - this.Length) < Constants.DeltaInDoubleComparsion)
                    {
                        return;
                    }
                    // extend profile
                    if (currentVerticalProfileLength < this.Length)
                    {
                        ExtendProfile(this.Length, this.TopologyProfile);
                    }
                    // trim profile
                    else
                    {
                        TrimProfile(this.Length, this.TopologyProfile);
                    }
                }
            }
        }

        #region Adjust Horizontal Profile

        /// <summary>
        /// Non-forced variant: it does nothing when the lengths already match within the delta.
        /// </summary>
        public void AdjustHorizontalProfile()
        {
            AdjustHorizontalProfile(false);
        }

        /// <summary>
        /// Works the opposite way to AdjustProfile: the horizontal elements are fitted to the
        /// vertical profile's length. With force set, the tolerance check is skipped, so even equal
        /// lengths go through ExtendHorizontalProfile and End is recomputed.
        /// </summary>
        public void AdjustHorizontalProfile(bool force)
        {

            if (this.mVProfile == null)
            {
                throw new Exception("vertical profle not set");
            }
            double? newLength = null;
            if (this.mVProfile != null)
            {
                newLength = GetProfileLength(this.mVProfile);
            }

            if (newLength != null)
            {
                double newL = (double)newLength;
                double horizontalLength = this.Length;
                if (!force)
                {
                    if (System.Math.Abs(horizontalLength - newL) < Constants.DeltaInDoubleComparsion)
                    {
                        return;
                    }
                }

                // extend element
                if (horizontalLength <= newL)
                {
                    ExtendHorizontalProfile(newL);
                }
                // trim element
                else
                {
                    // vstart is the vertical profile's starting station, 0 when the list is empty.
                    // TrimHorizontalProfile uses it to decide whether the head must be cut.
                    double vstart = 0;
                    if (this.mVProfile.Count > 0)
                    {
                        vstart = this.mVProfile[0].StartLength;
                    }

                    TrimHorizontalProfile(newL, vstart);
                    // After a head cut, the tail may still not match. This non-forced call extends
                    // or trims again and returns once the lengths agree within the delta. It also
                    // runs AdjustCrossSections, which then runs again below.
                    AdjustHorizontalProfile();
                }
            }
            AdjustCrossSections();
        }

        /// <summary>
        /// Extends the last horizontal element so that the span from the first start reaches the
        /// given length, so End becomes the first element's start plus newLength.
        /// </summary>
        private void ExtendHorizontalProfile(double newLength)
        {
            int size = HorizontalProfile.Count;
            if (size != 0)
            {
                RoadDataModel.Curves.Horizontal.IHorizontalElement lastElement = HorizontalProfile[size - 1];

                double startLength = lastElement.StartLength;
                double length = lastElement.Length;
                // diff is the length the last element must span. Example: first start 0, last
                // start 80 and newLength 150 give diff 70, and End becomes 80 + 70 = 150.
                double diff = newLength - (startLength - HorizontalProfile[0].StartLength);
                
                // The radius is the distance from the arc's start point to its centre. If diff
                // exceeds a full circle, the arc is extended by 97% of the circumference instead,
                // and the rest is added as a straight line. Example: r = 10 gives a circumference
                // of about 62.83; with diff 80 the arc gets about 60.95 and the line about 19.05.
                if (lastElement is HorizontalArc)
                {
                    HorizontalArc harc = lastElement as HorizontalArc;
                    double r = GeomUtility.GetLength(harc.StartPoint, harc.Center);
                    double maxLength = Math.PI * 2 * r;
                    if (diff > maxLength)
                    {

                        double arcLength = maxLength - maxLength * 0.03;
                        ((Curves.Common.IModifyable)lastElement).Extend(arcLength, true);
                        SpaceXYZ lastP = lastElement.GetCenterCoordinates(lastElement.Length);
                        // The new line runs from the arc's end along the vector GeomUtility.SubXYZ
                        // builds from the arc's start point and that end point. Its points are
                        // then linked back to it.
                        SpaceXYZ v = GeomUtility.SubXYZ(lastElement.StartPoint, lastP);
                        SpaceXYZ newP = GeomUtility.MovePoint(lastP, v, diff - arcLength);
                        HorizontalLine newElement = new HorizontalLine(lastP, newP, lastElement.EndLength);
                        lastP.HorizontalSegment = newElement;
                        newP.HorizontalSegment = newElement;
                        HorizontalProfile.Add(newElement);
                    }
                    else
                    {
                        ((Curves.Common.IModifyable)lastElement).Extend(diff, true);
                    }
                }
                else
                {
                    ((Curves.Common.IModifyable)lastElement).Extend(diff, true);
                }

                this.Length = newLength;
                this.End = startLength + diff;
            }
        }

        /// <summary>
        /// With a head cut, which happens when elementDev differs from the first start, the
        /// elements before the one containing elementDev are removed and that element is cut at
        /// elementDev. Start becomes its StartLength and End becomes Start + trimto, while the tail
        /// is left for the caller's follow-up call. Otherwise the tail is cut at trimto.
        /// </summary>
        private void TrimHorizontalProfile(double trimto, double elementDev)
        {
            RoadDataModel.Curves.Horizontal.IHorizontalElement element = null;
            double startLength = HorizontalProfile[0].StartLength;
            double tempSum = HorizontalProfile[0].StartLength;
            int startIndex = 0;
            if (Math.Abs(elementDev - HorizontalProfile[0].StartLength) > Constants.DeltaInDoubleComparsion)
            {
                for (int i = 0; i < HorizontalProfile.Count; i++)
                {
                    element = HorizontalProfile[i];
                    tempSum += element.Length;
                    // Walks the cumulative end stations from the first start until one reaches
                    // elementDev; that element is where the new head begins.
                    if (elementDev < tempSum || Math.Abs(elementDev - tempSum) < Constants.DeltaInDoubleComparsion)
                    {
                        startIndex = i;
                        break;
                    }
                }
                if (startIndex > 0)
                {
                    HorizontalProfile.RemoveRange(0, startIndex);
                }

                // The length from elementDev to the element's end is passed to Trim with false as
                // the flag, while the tail cut below passes true.
                double diff = element.EndLength - elementDev;
                ((Curves.Common.IModifyable)element).Trim(diff, false);
                this.Start = element.StartLength;
                this.Length = trimto;
                this.End = element.StartLength + this.Length;
            }
            else
            {
                int startIdx = 0;
                int oldLastIndex = HorizontalProfile.Count;

                element = null;
                startLength = 0;
                // Cumulative lengths here start at 0, so they are offsets from the first element.
                // Example: lengths 50, 60 and 40 from station 100 with trimto 90 stop at index 1
                // and cut it to 40. Index 2 is removed, Length becomes 90 and End becomes 190.
                for (int i = 0; i < HorizontalProfile.Count; i++)
                {
                    element = HorizontalProfile[i];
                    startLength = startLength + element.Length;
                    if (startLength > trimto || Math.Abs(startLength - trimto) < Constants.DeltaInDoubleComparsion)
                    {
                        startIdx = i;
                        break;
                    }
                }

                double endElementOldLength = element.Length;
                double diff = trimto - (element.StartLength - HorizontalProfile[0].StartLength);
                ((Curves.Common.IModifyable)element).Trim(diff, true);
                int index = startIdx + 1;
                HorizontalProfile.RemoveRange(index, oldLastIndex - index);
                this.Length = trimto;
                this.End = HorizontalProfile[0].StartLength + trimto;
            }
        }
        #endregion

        /// <summary>
        /// For a non-empty list, only the last element is extended, by the same span rule as
        /// ExtendHorizontalProfile. For an empty list, a single flat VerticalLine is created,
        /// running from the first horizontal StartLength to the last EndLength at a fixed Y of 500.
        /// </summary>
        private void ExtendProfile(double newLength, List<RoadDataModel.Curves.Vertical.IVerticalElement> list)
        {
            int size = list.Count;
            if (size != 0)
            {

                RoadDataModel.Curves.Vertical.IVerticalElement lastElement = list[size - 1];

                double diff = newLength - (lastElement.StartPoint.X - list[0].StartPoint.X);
                
                ((Curves.Common.IModifyable)lastElement).Extend(diff, true);
            }
            else
            {
                if (HorizontalProfile.Count > 0)
                {
                    SpaceXYZ start = new SpaceXYZ();
                    SpaceXYZ end = new SpaceXYZ();

                    

                    start.X = HorizontalProfile[0].StartLength;
                    end.X = HorizontalProfile[HorizontalProfile.Count - 1].EndLength;

                    start.Y = 500;
                    end.Y = 500;

                    VerticalLine el = new VerticalLine(start, end, this.Start);
                    start.VerticalSegment = el;
                    end.VerticalSegment = el;
                    el.Length = end.X - start.X;
                    list.Add(el);
                }
            }
        }

        /// <summary>
        /// Finds the first element whose end reaches newLength from the first start X, cuts it to
        /// the remaining length and removes every element after it. Example: spans 0–40, 40–100 and
        /// 100–160 with newLength 70 cut the second element to 30 and drop the third. Both callers
        /// trim only when the span exceeds newLength, so some element always qualifies.
        /// </summary>
        private void TrimProfile(double newLength, List<RoadDataModel.Curves.Vertical.IVerticalElement> list)
        {
            int startIndex = 0;
            int oldLastIndex = list.Count;

            RoadDataModel.Curves.Vertical.IVerticalElement element = null;
            for (int i = 0; i < list.Count; i++)
            {
                element = list[i];
                if (element.EndPoint.X - list[0].StartPoint.X > newLength 
                   || Math.Abs(element.EndPoint.X - list[0].StartPoint.X - newLength) < Constants.DeltaInDoubleComparsion)
                {
                    startIndex = i;
                    double diffe = newLength - (element.StartPoint.X - list[0].StartPoint.X);
                    ((Curves.Common.IModifyable)element).Trim(diffe, true);
                    break;
                }
            }
            int index = startIndex + 1;
            list.RemoveRange(index, oldLastIndex - index);
        }
        #region Adjust Cross-sections
        /// <summary>
        /// Returns the sections marked modified or added, as the same instances rather than clones,
        /// so edits to them affect this part.
        /// </summary>
        public List<CrossSection> GetUserCrossections()
        {
            List<CrossSection> list = new List<CrossSection>();
            foreach (CrossSection cs in this.CrossSections)
            {
                if( cs.Type == CrossSection.CSType.modified ||  cs.Type == CrossSection.CSType.added)
                {
                    list.Add(cs);
                }
            }
            return list;
        }

        /// <summary>
        /// The range test is inclusive here, unlike ImportCrossections. A matching existing section
        /// keeps its identity and takes over the incoming type, widths and slopes; other sections
        /// are appended, and out-of-range ones are dropped without a warning.
        /// </summary>
        public void InsertCrossections(List<CrossSection> crossections)
        {
            foreach (CrossSection cs in crossections)
            {
                if (cs.Sta >= this.Start && cs.Sta <= this.End)
                {
                    if (CrossSections.Contains(cs))
                    {
                        int index = CrossSections.IndexOf(cs);
                        CrossSection oldCs = CrossSections[index];
                        oldCs.Type = cs.Type;
                        oldCs.RightWidth = cs.RightWidth;
                        oldCs.LeftWidth = cs.LeftWidth;
                        oldCs.LeftSlope = cs.LeftSlope;
                        oldCs.RightSlope = cs.RightSlope;
                    }
                    else
                    {
                        CrossSections.Add(cs);
                    }
                }
            }
        }


        /// <summary>
        /// If the collection's last section, by collection order, is not at End, a clone of it
        /// moved to End is appended. This way a part with any sections also has one at its end
        /// station. Sections outside Start..End beyond the delta are then removed.
        /// </summary>
        private void AdjustCrossSections()
        {

            int index = this.CrossSections.Count;
            // add cs at last station

            CrossSection lastByUser = null;
            if (index > 0)
            {
                CrossSection last = this.CrossSections[index - 1];
                if (Math.Abs(last.Sta - this.End) > Constants.DeltaInDoubleComparsion)
                {
                    lastByUser = last.Clone();
                    lastByUser.Sta = this.End;
                    lastByUser.StaName = lastByUser.Sta.ToString();
                    CrossSections.Add(lastByUser);
                }              
            }

            // remove cs that are higher than the ealignmentPart length
            List<CrossSection> delete = new List<CrossSection>();
            // Sections to drop are gathered first and removed in a second loop, so the collection
            // is not changed while it is being enumerated.
            foreach (CrossSection cs in this.mCrossSections)
            {
                if (cs.Sta > this.End && Math.Abs(cs.Sta - this.End) > Constants.DeltaInDoubleComparsion
                    || cs.Sta < this.Start && Math.Abs(cs.Sta - this.Start) > Constants.DeltaInDoubleComparsion)
                {
                    delete.Add(cs);
                }
            }
            foreach (CrossSection cs in delete)
            {
                this.mCrossSections.Remove(cs);
            }

        }

        #endregion

        #region Adjust Alignment


        /// <summary>
        /// Appends a straight line that continues the last element's chord direction and repeats
        /// its length; at least one element must already exist. End grows by the new element's
        /// Length, and Length grows by its chord distance. AdjustProfile then fits the profiles and
        /// cross sections to the longer part.
        /// </summary>
        public void AddHorizontalElement()
        {
            RoadDataModel.Curves.Horizontal.IHorizontalElement last = this.HorizontalProfile[this.HorizontalProfile.Count - 1];

            SpaceXYZ start = last.EndPoint.Clone();
            double startLength = last.EndLength;
            SpaceXYZ vector = GeomUtility.SubXYZ(last.EndPoint, last.StartPoint);
            SpaceXYZ end = GeomUtility.MovePoint(start, vector, last.Length);

            HorizontalLine newElement = new HorizontalLine(start, end, startLength);

            newElement.StartPoint.HorizontalSegment = newElement;
            newElement.EndPoint.HorizontalSegment = newElement;

            this.HorizontalProfile.Add(newElement);

            this.End = this.End + newElement.Length;
            this.Length = this.Length + GeomUtility.GetLength(end, start);
            AdjustProfile();
            Modified = true;
        }

        /// <summary>
        /// Keeps at least one horizontal element. End and Length shrink by the removed element's
        /// length before the profiles are refitted.
        /// </summary>
        public void DeleteHorizontalElement()
        {
            if (this.HorizontalProfile.Count > 1)
            {
                this.End = this.End - this.HorizontalProfile[this.HorizontalProfile.Count - 1].Length;
                this.Length = this.Length - this.HorizontalProfile[this.HorizontalProfile.Count - 1].Length;
                this.HorizontalProfile.RemoveAt(this.HorizontalProfile.Count - 1);
                AdjustProfile();
                Modified = true;
            }
        }

        /// <summary>
        /// Appends a VerticalLine that repeats the last element's direction and X span. The
        /// horizontal profile is adjusted first, because AdjustTopologyProfile fits to the Length
        /// that AdjustHorizontalProfile updates.
        /// </summary>
        public void AddVerticalElement()
        {
            RoadDataModel.Curves.Vertical.IVerticalElement last = this.VerticalProfile[this.VerticalProfile.Count - 1];

            SpaceXYZ start = last.EndPoint.Clone();
            double startLength = last.EndLength;
            SpaceXYZ vector = GeomUtility.SubXYZ(last.EndPoint, last.StartPoint);
            SpaceXYZ end = GeomUtility.MovePoint(start, vector, GeomUtility.GetLength(last.EndPoint , last.StartPoint));
            VerticalLine newElement = new VerticalLine(start, end, last.EndPoint.X - last.StartPoint.X, startLength);

            newElement.StartPoint.VerticalSegment = newElement;
            newElement.EndPoint.VerticalSegment = newElement;

            this.VerticalProfile.Add(newElement);
            AdjustHorizontalProfile();
            AdjustTopologyProfile();
            Modified = true;
        }

        /// <summary>
        /// Keeps at least one vertical element, and uses the same order as AddVerticalElement:
        /// horizontal before topology.
        /// </summary>
        public void DeleteVerticalElement()
        {
            if (this.VerticalProfile.Count > 1)
            {
                this.VerticalProfile.RemoveAt(this.VerticalProfile.Count - 1);
                AdjustHorizontalProfile();
                AdjustTopologyProfile();
                Modified = true;
            }
        }

        #endregion

        #endregion
        #endregion
    }
}
