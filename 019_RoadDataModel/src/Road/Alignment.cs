using System;
using System.Collections.Generic;
using System.Linq;
using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Resources.Strings;

namespace RoadDataModel.Road
{
    /// <summary>
    /// This class consist data about road alignment
    /// </summary>
    [Serializable]
    public class Alignment : BaseAlignment
    {
        /// <summary>
        /// Longest default selection in stations; a longer span is cut to Start .. Start + 2000.
        /// </summary>
        private const double maxAlignmentLength = 2000d;

        private double? defaultSelectionStart;

        private double? defaultSelectionEnd;

        #region public methods

        /// <summary>
        /// Initializes a new instance of the <see cref="Alignment"/> class.
        /// </summary>
        /// <param name="parentRoad">The parent road.</param>
        public Alignment(RoadDefinition parentRoad)
        {
            HorizontalProjection = new List<IHorizontalElement>();
            PureCrossectionsList = new CrossSectionCollection();
            VerticalProfile = new List<VerticalProfile>();
            ParentRoad = parentRoad;
            ObjectGuid = Guid.NewGuid().ToString();
        }

        /// <summary>
        /// The name of Align
        /// </summary>
        /// <value>The name.</value>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        /// <value>The description.</value>
        public string Description { get; set; }

        /// <summary>
        /// HorizontalProjection of alignment
        /// </summary>
        /// <value>The horizontal profile.</value>
        public List<IHorizontalElement> HorizontalProjection { get { return m_horizontalProfile; } set { m_horizontalProfile = value; } }

        /// <summary>
        /// Vertical profile alignment
        /// </summary>
        /// <value>The vertical profile.</value>
        public List<VerticalProfile> VerticalProfile { get; set; }

        /// <summary>
        /// Gets or sets the pure CrossecionsList.
        /// </summary>
        /// <value>List of CrossSection.</value>
        public CrossSectionCollection PureCrossectionsList { get; set; }

        /// <summary>
        /// Gets or sets the parent road.
        /// </summary>
        /// <value>The parent road.</value>
        public RoadDefinition ParentRoad { get; set; }

        /// <summary>
        /// Gets or sets the global offset vector.
        /// </summary>
        /// <value>Vector Offset</value>
        public SpaceXYZ GlobalOffsetVector { get; set; }

        /// <summary>
        /// Sets the default end.
        /// </summary>
        /// <value>The default end.</value>
        public double? DefaultSelectionEnd { set { defaultSelectionEnd = value; } }

        /// <summary>
        /// Sets the default start.
        /// </summary>
        /// <value>The default start.</value>
        public double? DefaultSelectionStart { set { defaultSelectionStart = value; } }

        /// <summary>
        /// Gets the points of horizontal alignment from moment of station 
        /// 0.0 *1 to end of alignment.
        /// </summary>
        /// <returns></returns>
        /// *1 - this value can be change. If Alignment has no StartStation from moment of this first station.
        public List<SpaceXYZ> GetMainAlignmentPoints()
        {
            return this.GetMainAlignmentPoints(this.Start, this.Start + this.Length);
        }

        /// <summary>
        /// Trims the alignment.
        /// </summary>
        /// <param name="startLength">The start length.</param>
        /// <param name="endLength">The end length.</param>
        /// <returns>Trimmed alignnment</returns>
        public AlignmentPart TrimAlignment(double startLength, double endLength)
        {
            var alignmentPart = new AlignmentPart(startLength, endLength);
            alignmentPart.ObjectGuid = ObjectGuid;
          
            // pick up CSs from selection
            foreach (CrossSection item in this.PureCrossectionsList)
            {
                // Both ends are inclusive, so a cross section exactly at startLength or endLength
                // is kept, and Contains below then skips the matching bridge end section.
                if (item.Sta >= startLength && item.Sta <= endLength)
                {
                    // MemberOf is set on the original cross section, not on the clone, so this
                    // changes items in PureCrossectionsList as a side effect.
                    item.MemberOf = alignmentPart;
                    alignmentPart.CrossSections.Add(item.Clone());
                }
            }

            var firsCs = new CrossSection
                             {
                                 Sta = startLength,
                                 StaName = startLength.ToString(),
                                 Type = CrossSection.CSType.bridgeStart,
                                 MemberOf = alignmentPart
                             };

            var lastCs = new CrossSection
                            {
                                Sta = endLength,
                                StaName = endLength.ToString(),
                                Type = CrossSection.CSType.bridgeEnd,
                                MemberOf = alignmentPart
                            };

            if (!alignmentPart.CrossSections.Contains(firsCs))
            {
                // Widths and slopes are taken from the sections already collected, so this must
                // run before the new section itself is added.
                firsCs.SetAppropriateWidthAndSlopes(alignmentPart.CrossSections);
                alignmentPart.CrossSections.Add(firsCs);
            }

            if (!alignmentPart.CrossSections.Contains(lastCs))
            {
                lastCs.SetAppropriateWidthAndSlopes(alignmentPart.CrossSections);
                alignmentPart.CrossSections.Add(lastCs);
            }

            // Horizontal elements are cloned and cut to the range, so this alignment's own
            // geometry is not changed.
            alignmentPart.HorizontalProfile = TrimCoordinateGeometries(startLength, endLength);
            alignmentPart.ParentAlignment = this;

            alignmentPart.Name = Name;
            alignmentPart.Start = startLength;
            alignmentPart.Length = endLength - startLength;

            // if exist definition for topo and vertical profile in our road - we can use it)
            if (this.VerticalProfile.Count > 0 && this.VerticalProfile[0].ProfileAlignments.Count > 0)
            {
                bool isTopoVert = false;

                for (int j = 0; j < this.VerticalProfile[0].ProfileAlignments.Count; j++)
                {
                    ProfAlign vert = this.VerticalProfile[0].ProfileAlignments[j];
                    // The first pass picks a profile whose name matches the road template and does
                    // not match the terrain one; if several match, the last one wins because the
                    // loop does not stop.
                    if (vert.VerticalProjection.Count > 0 && FlagCompare(Texts.TEMPLATE_ROAD_VERICAL_PROFILE, Texts.TEMPLATE_TERRAIN_VERICAL_PROFILE, vert.Name))
                    {
                        isTopoVert = true;

                        // fill adjusted alignment with founded data
                        alignmentPart.DefineVerticalProfile(0, j);

                        // OLD LandXML doen't support two alignments in one instance.
                        // So we ASSUME that all profiles are in section 0 and we adjust values.
                        alignmentPart.VerticalGroupIndex = 0;
                        alignmentPart.VerticalProfileIndex = j;
                    }
                }

                // we haven't Top vertical profile...
                if (!isTopoVert)
                {
                    // take a profile that is not a Terrain Vertical
                    for (int j = 0; j < this.VerticalProfile[0].ProfileAlignments.Count; j++)
                    {
                        ProfAlign vert = this.VerticalProfile[0].ProfileAlignments[j];
                        // The second pass takes any non-empty profile whose name contains none of
                        // the terrain template parts; again the last match wins.
                        if (vert.VerticalProjection.Count > 0 && FlagEqual(Texts.TEMPLATE_TERRAIN_VERICAL_PROFILE, vert.Name, true))
                        {
                            isTopoVert = true;

                            // fill adjusted alignment with founded data
                            alignmentPart.DefineVerticalProfile(0, j);

                            // OLD LandXML doen't support two alignments in one instance.
                            // So we ASSUME that all profiles are in section 0 and we adjust values.
                            alignmentPart.VerticalGroupIndex = 0;
                            alignmentPart.VerticalProfileIndex = j;
                        }
                    }

                    // no such profile found
                    if (!isTopoVert)
                    {
                        // When nothing matches, profile 0 is used even if its VerticalProjection
                        // is empty.
                        alignmentPart.DefineVerticalProfile(0, 0);

                        // OLD LandXML doen't support two alignments in one instance.
                        // So we ASSUME that all profiles are in section 0 and we adjust values.
                        alignmentPart.VerticalGroupIndex = 0;
                        alignmentPart.VerticalProfileIndex = 0;
                    }
                }
            }

            // we have more then one vertical airgborment profiles
            if (this.VerticalProfile.Count > 0 && this.VerticalProfile[0].ProfileAlignments.Count > 1)
            {
                bool isTopoVert = false;

                for (int j = 0; j < this.VerticalProfile[0].ProfileAlignments.Count; j++)
                {
                    ProfAlign vert = this.VerticalProfile[0].ProfileAlignments[j];
                    // The terrain profile must differ from the one chosen as the vertical profile,
                    // so one profile is not used for both roles.
                    if (vert.VerticalProjection.Count > 0 && FlagEqual(Texts.TEMPLATE_TERRAIN_VERICAL_PROFILE, vert.Name) && j != alignmentPart.VerticalProfileIndex)
                    {
                        isTopoVert = true;

                        // fill adjusted alignment with founded data
                        alignmentPart.DefineTopologyProfile(0, j);

                        // OLD LandXML doen't support two alignments in one instance.
                        // So we ASSUME that all profiles are in section 0 and we adjust values.
                        alignmentPart.TopologyGroupIndex = 0;
                        alignmentPart.TopologyProfileIndex = j;
                    }
                }

                // if we haven't Terrain Vertiacl - set Topology for Vertical[0]
                // we haven't Top vertical profile...
                if (!isTopoVert)
                {
                    // we don't have other Terrain  and top vertical profile than used as VerticlaProfile
                    if (alignmentPart.VerticalProfileIndex != 1)
                    {
                        // With at least two profiles and no separate terrain profile, index 1 is
                        // used, or index 0 when 1 is already the vertical profile.
                        alignmentPart.DefineTopologyProfile(0, 1);

                        // OLD LandXML doen't support two alignments in one instance.
                        // So we ASSUME that all profiles are in section 0 and we adjust values.
                        alignmentPart.TopologyGroupIndex = 0;
                        alignmentPart.TopologyProfileIndex = 1;
                    }
                    else
                    {
                        alignmentPart.DefineTopologyProfile(0, 0);

                        // OLD LandXML doen't support two alignments in one instance.
                        // So we ASSUME that all profiles are in section 0 and we adjust values.
                        alignmentPart.TopologyGroupIndex = 0;
                        alignmentPart.TopologyProfileIndex = 0;
                    }
                }
            }
            else
            {
                alignmentPart.TopologyGroupIndex = 0;
                // -1 marks that no topology profile exists; this also happens when there is only
                // one profile.
                alignmentPart.TopologyProfileIndex = -1;
            }

            if (ParentRoad.ParentProject.Source == LandXMLProject.Sources.None)
            {
                // Profiles and horizontal geometry are rebased only when the project source is
                // None; other sources keep their values.
                alignmentPart.AdjustProfile();
                alignmentPart.AdjustHorizontalProfile(true);
            }

            // The bridge end sections were appended last, so sorting puts them at their stations.
            alignmentPart.CrossSections.SortCrossSectionsBySTA();

            return alignmentPart;
        }

        /// <summary>
        /// Return string of object.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// Sets the appropriate default start end stations.
        /// </summary>
        /// <param name="warnings">The warnings.</param>
        /// <returns>Adjust have been applayed</returns>
        public bool SetAppropriateDefaultStartEndStations(List<UserMessage> warnings)
        {
            bool result = false;
            // Only an over-long span is reset, and then to the start of the alignment, not to the
            // earlier selected start. For example, Start 100, Length 5000 gives a selection of
            // 100..2100.
            if (this.GetDefaultEnd() - this.GetDefaultStart() > maxAlignmentLength)
            {
                // The message is built with road name, alignment name and limit, while the
                // resource text has placeholders for alignment name and two stations.
                warnings.Add(new UserMessage(Texts.WA_SELECTED_FRAGMENT_TRIMMED, new MessageParam(this.ParentRoad.Name, MessageParam.ParamType.String), new MessageParam(this.Name, MessageParam.ParamType.String), new MessageParam(maxAlignmentLength, MessageParam.ParamType.Station)));
                this.DefaultSelectionStart = this.Start;
                this.DefaultSelectionEnd = this.Start + maxAlignmentLength;
                result = true;
            }
            else
            {
                if (!this.defaultSelectionStart.HasValue)
                {
                    this.DefaultSelectionStart = this.Start;
                }

                if (!this.defaultSelectionEnd.HasValue)
                {
                     this.DefaultSelectionEnd = this.Start + this.Length;
                }

                result = false;
            }

            return result;
        }

        /// <summary>
        /// Gets the default start.
        /// </summary>
        /// <returns>Default start station.</returns>
        public double GetDefaultStart()
        {
            double defaultSelectionStartLocal = this.Start;
            // A stored start outside [Start, Start + Length] is ignored, and the alignment start
            // is used instead.
            if (this.defaultSelectionStart.HasValue && this.defaultSelectionStart.Value >= this.Start && this.defaultSelectionStart.Value <= this.Start + this.Length)
            {
                defaultSelectionStartLocal = this.defaultSelectionStart.Value;
            }

            return defaultSelectionStartLocal;
        }

        /// <summary>
        /// Gets the default end.
        /// </summary>
        /// <returns>Default end station</returns>
        public double GetDefaultEnd()
        {
            double defaultSelectionEndLocal = this.Start + this.Length;

            // A stored end outside the alignment range falls back to the alignment end; the check
            // does not compare it with the start.
            if (this.defaultSelectionEnd.HasValue && this.defaultSelectionEnd.Value >= this.Start && this.defaultSelectionEnd.Value <= this.Start + this.Length)
            {
                defaultSelectionEndLocal = this.defaultSelectionEnd.Value;
            }

            return defaultSelectionEndLocal;
        }

        private bool FlagCompare(string textFlag, string textFiltered, string name)
        {
            if (FlagEqual(textFlag, name))
            {
                // Filters are split on ';' and compared case-insensitively as substrings, so a
                // name that contains any filter part is rejected.
                foreach (string filterItem in textFiltered.Split(';'))
                {
                    if (name.ToLower().Contains(filterItem.ToLower()))
                    {
                        return false;
                    }
                }

                return true;
            }

            return false;
        }

        private bool FlagEqual(string textFlag, string name)
        {
            return FlagEqual(textFlag, name, false);
        }

        private bool FlagEqual(string textFlag, string name, bool containNot)
        {
            string flags = textFlag;
            if (containNot)
            {
                // With containNot, true means no flag part occurs in the name. An empty part from
                // ";;" is contained in every name and makes this false.
                foreach (string item in flags.Split(';'))
                {
                    if (name.ToLower().Contains(item.ToLower()))
                    {
                        return false;
                    }
                }

                return true;
            }

            // else
            foreach (string item in flags.Split(';'))
            {
                if (name.ToLower().Contains(item.ToLower()))
                {
                    return true;
                }
            }

            return false;
        }

        private List<IHorizontalElement> TrimCoordinateGeometries(double startLength, double endLength)
        {
            var hp = new List<IHorizontalElement>();

            // enumerating and get geometries from range
            foreach (IHorizontalElement item in this.HorizontalProjection)
            {
                // Three cases keep an element: it holds the start, it lies fully inside the range,
                // or it holds the end. An element spanning the whole range matches the first case.
                if (startLength >= item.StartLength && item.EndLength >= startLength)
                {
                    // local geom ->StartLength
                    var ih = (IHorizontalElement)item.Clone();
                    hp.Add(ih);
                }
                else if (startLength <= item.StartLength && endLength >= item.EndLength)
                {
                    var ih = (IHorizontalElement)item.Clone();
                    hp.Add(ih);
                }
                else if (item.StartLength <= endLength && item.EndLength >= endLength)
                {
                    var ih = (IHorizontalElement)item.Clone();
                    hp.Add(ih);
                }
            }

            if (hp.Count > 0)
            {
                bool adjusted = false;
                // Only lines and arcs get their end points moved to the cut stations; clothoids
                // and other elements keep their full geometry at the edges.
                if (hp[0] is HorizontalLine || hp[0] is HorizontalArc)
                {
                    hp[0].StartPoint = this.GetPointAtLength(startLength);
                    adjusted = true;
                }

                if (hp[hp.Count - 1] is HorizontalLine || hp[hp.Count - 1] is HorizontalArc)
                {
                    hp[hp.Count - 1].EndPoint = this.GetPointAtLength(endLength);
                    adjusted = true;
                }

                if (adjusted)
                {
                    this.AdjustLenghtAfterTrim(startLength, endLength, hp);
                }
            }

            // update references
            foreach (IHorizontalElement item in hp)
            {
                // The clones' end points are pointed back at the cloned elements, so they no
                // longer refer to the source segments.
                item.StartPoint.HorizontalSegment = item;
                item.EndPoint.HorizontalSegment = item;
            }

            return hp;
        }

        private void AdjustLenghtAfterTrim(double startLength, double endLength, List<IHorizontalElement> hp)
        {
            hp[0].StartLength = startLength;
            hp[hp.Count - 1].EndLength = endLength;

            // define points of line (work arround)
            if (hp[0] is HorizontalLine || hp[0] is HorizontalArc)
            {
                // Length is recalculated from the moved points; other element types keep their
                // stored length.
                hp[0].Length = hp[0].CalculateLength();
            }

            if (hp[hp.Count - 1] is HorizontalLine || hp[hp.Count - 1] is HorizontalArc)
            {
                hp[hp.Count - 1].Length = hp[hp.Count - 1].CalculateLength();
            }
        }

        /// <summary>
        /// Gets the CrossectionFromRange
        /// </summary>
        /// <param name="start">The start station.</param>
        /// <param name="end">The end station.</param>
        /// <returns>Range of cross section</returns>
        public override CrossSectionCollection GetCrossectionFromRange(double start, double end)
        {
            var croslist = new CrossSectionCollection();
            foreach (CrossSection item in PureCrossectionsList)
            {
                if (item.Sta >= start && item.Sta <= end)
                {
                    croslist.Add(item.Clone());
                }
            }

            return croslist;
        }

        #endregion
    }
}
