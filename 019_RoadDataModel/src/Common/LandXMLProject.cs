using System;
using System.Collections.Generic;
using System.Linq;

namespace RoadDataModel.Common
{
    using RoadDataModel.Curves.Horizontal;
    using RoadDataModel.Road;
    using RoadDataModel.Resources.Strings;
    using RoadDataModel.Topography;

    /// <summary>
    /// Represents the collection of all parameters and elements needed to describe the road and the project in general.
    /// </summary>
    [Serializable]
    public class LandXMLProject
    {
        #region Actions Definition

        /// <summary>
        /// Defines whether the project should be updated or created.
        /// </summary>
        public enum ActionTypes
        {
            create,
            update
        }

        #endregion

        #region Units Definition
        
        /// <summary>
        /// Defines the types of measure units
        /// </summary>
        public enum Units
        {
            meter,
            squareMeter,
            cubicMeter,
            decimal_degrees,
            mmHG,
            celsius,
            milimeter,
            centimeter,
            kilometer,
            foot,
            inch,
            mile,
            USSurveyFoot,
            yard,
            decimeter
        }
        #endregion

        #region Sources Definition
        
        /// <summary>
        /// Defines the source application that created the file.
        /// </summary>
        public enum Sources
        {
            LandXML,
            Civil3D,
            None,
            ClipBoard
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the unit of measure for the project/road linear dimensions.
        /// </summary>
        public Units LinearUnit { get; set; }

        /// <summary>
        /// Gets or sets the unit of measure for the project/road area.
        /// </summary>
        public Units AreaUnit { get; set; }

        /// <summary>
        /// Gets or sets the unit of measure for the project/road volume.
        /// </summary>
        public Units VolumeUnit { get; set; }

        /// <summary>
        /// Gets or sets the unit of measure for the project/road temperature.
        /// </summary>
        public Units TemperatureUnit { get; set; }

        /// <summary>
        /// Gets or sets the unit of measure for the project/road pressure.
        /// </summary>
        public Units PressureUnit { get; set; }

        /// <summary>
        /// Gets or sets the unit of measure for the project/road anglular dimensions.
        /// </summary>
        public Units AnglularUnit { get; set; }

        /// <summary>
        /// Gets or sets the unit of measure for the project/road dimensions.
        /// </summary>
        public Units DirectionUnit { get; set; }

        /// <summary>
        /// Gets or sets list with roads.
        /// </summary>
        public List<RoadDefinition> Roads { get; set; }

        /// <summary>
        /// Gets or sets the oroject topographic surfaces.
        /// </summary>
        public List<Surface> Surfaces { get; set; }

        /// <summary>
        /// Gets or sets the list with trims which where not converted to parts of alignments.
        /// </summary>
        public List<TrimDescriptor> TrimDescriptions { get; set; }

        /// <summary>
        /// Gets or sets topographic surface calculation definition in the project.
        /// </summary>
        public TopographyDefinition Topography { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether to load project topographic surface data.
        /// </summary>
        /// <value>true if topographic surface should be loaded.</value>
        public bool LoadTopography { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether to load conversion data of project alignments.
        /// </summary>
        /// <value>true if alignment conversion data should be loaded.</value>
        public bool LoadSelectedRoads { get; set; }

        /// <summary>
        /// Gets or sets project definitions of road parts, as result of trims created during project creation.
        /// </summary>
        public List<RoadPart> SelectedRoadParts { get; set; }

        /// <summary>
        /// Gets or sets project alignment parts, as result of trims created during project creation.
        /// </summary>
        public List<AlignmentPart> SelectedAlignmentParts { get; set; }

        /// <summary>
        /// Gets or sets description of project movement, to move project geometry in position.
        /// </summary>
        public IMovementDefinition MovementInformation { get; set; }

        /// <summary>
        /// Gets or sets the name of project.
        /// </summary>
        public string ProjectName { get; set; }

        /// <summary>
        /// Gets or sets the z coordinate rotation of project.
        /// </summary>
        public double ZRotation { get; set; }

        /// <summary>
        /// Gets or sets the file path of road project xml description file.
        /// </summary>
        public string ProjectFilePath { get; set; }

        /// <summary>
        /// Gets or sets the source application that created the file.
        /// </summary>
        public Sources Source { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether project file should be modified or created.
        /// </summary>
        public ActionTypes ActionType { get; set; }

        /// <summary>
        /// Point which was used for horizontal rotation of road project.
        /// </summary>
        private SpaceXYZ rotationToZeroPoint = new SpaceXYZ(0, 0, 0);

        /// <summary>
        /// Value indicating whether center point was calculated as etalon for road coordinates and scope definition.
        /// </summary>
        private bool assignCenterPointCoordinates = true;

        /// <summary>
        /// Gets definition of expected primary control/paning point for visualization functionality.
        /// </summary>
        private SpaceXYZ RotationCenter
        {
            get
            {
                if (this.MovementInformation != null)
                {
                    return this.MovementInformation.GetMovementVector();
                }
                else
                {
                    return new SpaceXYZ(0, 0, 0);
                }
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether center point was calculated as etalon for road coordinates and scope definition.
        /// </summary>
        public bool AssignCenterPointCoordinates
        {
            get
            {
                return this.assignCenterPointCoordinates;
            }

            set
            {
                this.assignCenterPointCoordinates = value;
            }
        }

        #endregion


        /// <summary>
        /// Initializes a new instance of the LandXMLProject class.
        /// </summary>
        public LandXMLProject()
        {
            this.ProjectName = Texts.DEF_ProjectName;
            this.Roads = new List<RoadDefinition>();
            this.Surfaces = new List<Surface>();
            this.SelectedRoadParts = new List<RoadPart>();
            this.SelectedAlignmentParts = new List<AlignmentPart>();
            this.TrimDescriptions = new List<TrimDescriptor>();
            this.LoadSelectedRoads = true;
            this.ActionType = ActionTypes.create;
        }

        /// <summary>
        /// Creates default project with default road definition and default alignment definition.
        /// </summary>
        /// <param name="startPoint">Alignment geometry start point.</param>
        /// <param name="endPoint">Alignment geometry end point.</param>
        public LandXMLProject(SpaceXYZ startPoint, SpaceXYZ endPoint)
            : this()
        {
            this.ActionType = ActionTypes.create;
            this.LinearUnit = Units.meter;
            this.Source = Sources.None;
            RoadDefinition roadDef = new RoadDefinition(this);
            roadDef.Name = Texts.DEF_RoadName;
            Alignment align = new Alignment(roadDef);
            align.Name = Texts.DEF_AlignmentName;

            SpaceXYZ p = startPoint.Clone();
            SpaceXYZ q = endPoint.Clone();
            // The horizontal geometry is kept flat. Heights go into the vertical profile instead,
            // with station on X and height on Y.
            p.Z = q.Z = 0;
            HorizontalLine geom = new HorizontalLine(p, q, 0);
            align.HorizontalProjection.Add(geom);

            ProfAlign profileAlign = new ProfAlign();
            PVI pviStart = new PVI();
            pviStart.Type = PVI.PVIType.line;
            // Both points need a Z value, because .Value throws on a null Z.
            pviStart.PviPoint = new SpaceXYZ(0, startPoint.Z.Value, 0);
            profileAlign.PVIPoits.Add(pviStart);
            PVI pviEnd = new PVI();
            pviEnd.Type = PVI.PVIType.line;
            pviEnd.PviPoint = new SpaceXYZ(geom.Length, endPoint.Z.Value, 0);
            profileAlign.PVIPoits.Add(pviEnd);
            profileAlign.Name = " ";
            VerticalProfile vertProf = new VerticalProfile();
            vertProf.Name = " ";
            vertProf.ProfileAlignments.Add(profileAlign);
            align.VerticalProfile.Add(vertProf);

            CrossSection crossSectionStart = new CrossSection(align);
            crossSectionStart.Sta = 0;
            crossSectionStart.StaName = "0";
            crossSectionStart.Type = CrossSection.CSType.oryginal;
            align.PureCrossectionsList.Add(crossSectionStart);
            // Generated sections are placed every DefaultCrossSectionDistance, strictly before the
            // end. The end always gets its own section. For a length of 100 and a spacing of 25,
            // sections fall at 0, 25, 50, 75 and 100.
            double counter = Constants.DefaultCrossSectionDistance;
            while (counter < geom.Length)
            {
                CrossSection cs = new CrossSection(align);
                cs.Sta = counter;
                cs.StaName = counter.ToString();
                cs.Type = CrossSection.CSType.generated;
                align.PureCrossectionsList.Add(cs);
                counter += Constants.DefaultCrossSectionDistance;
            }

            CrossSection crossSectionEnd = new CrossSection(align);
            crossSectionEnd.Sta = geom.Length;
            crossSectionEnd.StaName = geom.Length.ToString();
            crossSectionEnd.Type = CrossSection.CSType.oryginal;
            align.PureCrossectionsList.Add(crossSectionEnd);

            align.Length = geom.Length;
            roadDef.Alignments.Add(align);

            this.Roads.Add(roadDef);
            // Road 0 and alignment 0 are the ones just added, so the default trim covers the whole
            // new alignment.
            this.TrimDescriptions.Add(new TrimDescriptor(0, 0, roadDef.Alignments[0].GetDefaultStart(), roadDef.Alignments[0].GetDefaultEnd(), null));
        }

        /// <summary>
        /// Returns pure copy of project without any computed data.
        /// </summary>
        /// <returns></returns>
        public LandXMLProject GetTopologyProject()
        {
            // Roads, selected parts and trims are left empty. Surfaces, Topography and
            // MovementInformation are shared by reference rather than copied.
            LandXMLProject newProject = new LandXMLProject();
            newProject.LinearUnit = this.LinearUnit;
            newProject.AreaUnit = this.AreaUnit;
            newProject.VolumeUnit = this.VolumeUnit;
            newProject.TemperatureUnit = this.TemperatureUnit;
            newProject.PressureUnit = this.PressureUnit;
            newProject.AnglularUnit = this.AnglularUnit;
            newProject.DirectionUnit = this.DirectionUnit;

            foreach (Surface sur in this.Surfaces)
            {
                newProject.Surfaces.Add(sur);
            }
     
            newProject.Topography = this.Topography;
            // The copy always loads topography and never loads selected roads.
            newProject.LoadTopography = true;
            newProject.LoadSelectedRoads = false;
            newProject.MovementInformation = this.MovementInformation;
            newProject.ProjectName = this.ProjectName;
            newProject.ZRotation = this.ZRotation;
            newProject.rotationToZeroPoint = this.rotationToZeroPoint;
            newProject.AssignCenterPointCoordinates = this.AssignCenterPointCoordinates;
            newProject.ProjectFilePath = this.ProjectFilePath;
            newProject.Source = this.Source;
            newProject.ActionType = this.ActionType;
            return newProject;
        }

        /// <summary>
        /// Clears topography data of project, leaving at most the active topographic surface.
        /// </summary>
        /// <param name="allSurfaces">if set to <c>true</c> clear all surfaces.</param>
        public void ClearTopologyData(bool allSurfaces)
        {
            // Both the all-surfaces case and the no-active-topography case fully clear the data
            // and turn off loading.
            if( allSurfaces )
            {
                this.Topography = null;
                this.Surfaces.Clear();
                this.LoadTopography = false;
            }
            else if( this.LoadTopography && this.Topography != null )
            {
                // TopographySurfaceId must be a valid index into Surfaces. After this, the kept
                // surface is the only one, so the id is reset to 0.
                Surface actTop = this.Surfaces[this.Topography.TopographySurfaceId];
                this.Surfaces.Clear();
                this.Surfaces.Add(actTop);
                this.Topography.TopographySurfaceId = 0;
            }
            else
            {
                this.Topography = null;
                this.Surfaces.Clear();
                this.LoadTopography = false;
            }
        }

        /// <summary>
        /// Creates part of alignment descriptions onj the basis of list of trim descriptors - it is method should be used only in constructors.
        /// </summary>
        public void SynchronizationTrimsWithAlignmentParts()
        {
            this.TrimDescriptions.Clear();
            foreach (AlignmentPart path in this.SelectedAlignmentParts)
            {
                // Every selected part's road and alignment must still be in the project. Otherwise
                // IndexOf returns -1 and the indexing throws.
                int roadIndex = this.Roads.IndexOf(path.ParentAlignment.ParentRoad);
                int alignmentId = this.Roads[roadIndex].Alignments.IndexOf(path.ParentAlignment);
                // The end is computed as start plus length, so these trims match the part bounds
                // exactly.
                this.TrimDescriptions.Add(new TrimDescriptor(roadIndex, alignmentId, path.Start, path.Start + path.Length, path, path.IsHorizontal));
            }
        }

        /// <summary>
        /// Function that creates proper road parts.
        /// </summary>
        /// <param name="errors">If error occurs then input list of UserMessage is increased.</param>
        /// <param name="warnings">If warning occurs then input list of UserMessage is increased.</param>
        /// <returns>True in case of success, false otherwise.</returns>
        public bool GenerateRoads(List<UserMessage> errors, List<UserMessage> warnings)
        {
            // Parts are cleared first. If this method fails partway, SelectedRoadParts holds only
            // the parts built before the failure.
            this.SelectedRoadParts.Clear();

            if (!this.PerformDefaultTransform(errors, warnings))
            {
                return false;
            }

            RoadPart newRoadPart;

            try
            {
                foreach (AlignmentPart alognmentPath in this.SelectedAlignmentParts)
                {
                    // The movement vector is read after PerformDefaultTransform, so a
                    // geometric-centre movement reflects the current alignment parts.
                    newRoadPart = new RoadPart(alognmentPath, this.RotationCenter);
                    if (!this.ProcessRoadPart(newRoadPart, errors, warnings))
                    {
                        return false;
                    }

                    newRoadPart.PrepareCrossSections();
                    foreach (CrossSection cs in newRoadPart.FullCrossSections)
                    {
                        // The return value is ignored. This call runs for every full cross-section
                        // just after PrepareCrossSections.
                        newRoadPart.GetVerticalOffsetForThickness(0, cs.Sta);
                    }

                    this.SelectedRoadParts.Add(newRoadPart);
                }
            }
            catch (Exception e)
            {
                // Exceptions are turned into an error message and a false result, so callers see
                // failure only through the errors list.
                errors.Add(new UserMessage(e.Message + Environment.NewLine + e.ToString()));
                return false;
            }
            return true;
        }

        /// <summary>
        /// Removes all rotation for Z dimension.
        /// </summary>
        public void ClearHorizontalRotation()
        {
            if (this.ZRotation != 0)
            {
                // Undoing uses the same pivot with the opposite angle. The pivot and angle are
                // reset only after this, because the rotation needs them.
                this.RotateToZeroPoint(this.rotationToZeroPoint, -1 * this.ZRotation);

                this.rotationToZeroPoint = new SpaceXYZ(0, 0, 0);
                this.ZRotation = 0;
            }

            // The horizontal flag is cleared on every part and trim even when no rotation was
            // applied.
            foreach (AlignmentPart alignment in this.SelectedAlignmentParts)
            {
                alignment.IsHorizontal = false;
            }

            foreach (TrimDescriptor trim in this.TrimDescriptions)
            {
                trim.IsHorizontal = false;
            }
        }

        /// <summary>
        /// Performs horizontal Z rotation of Project rotationToZeroPoint + rotation.
        /// </summary>
        /// <param name="startPoint"></param>
        /// <param name="endPoint"></param>
        public double SetHorizontalRotation(SpaceXYZ startPoint, SpaceXYZ endPoint)
        {
            // The pivot is kept so that ClearHorizontalRotation can undo this turn about the same
            // point.
            this.rotationToZeroPoint = startPoint;

            SpaceXYZ rotationVector = GeomUtility.SubXYZ(endPoint, startPoint);
            // The reference direction is the +X unit vector. The stored angle is measured from the
            // given segment to +X, so rotating by it lines the segment up with the X axis.
            SpaceXYZ zeroVector = GeomUtility.SubXYZ(new SpaceXYZ(startPoint.X + 1, startPoint.Y, startPoint.Z), startPoint);

            this.ZRotation = GeomUtility.OrientedAngleBetweenVect(rotationVector, zeroVector);

            this.RotateToZeroPoint(this.rotationToZeroPoint, this.ZRotation);

            return this.ZRotation;
        }

        /// <summary>
        /// Creates selected alignment parts on the basis of definition from trim descriptors.
        /// </summary>
        /// <param name="trims">Trim descriptors that will be converted to alignment parts.</param>
        /// <param name="errors">Validation errors.</param>
        /// <param name="warnings">Validation warnings.</param>
        /// <returns>True in case of success, false otherwise.</returns>
        public bool GenerateAlignmentParts(List<TrimDescriptor> trims, List<UserMessage> errors, List<UserMessage> warnings)
        {
            List<AlignmentPart> partsToOverride = new List<AlignmentPart>();
            foreach (TrimDescriptor desc in trims)
            {
                if (desc.Override)
                {
                    partsToOverride.Add(desc.AlignmentPart);
                }
            }

            // Parts flagged for override are not treated as overlaps, so a trim can replace its
            // own earlier part.
            if (this.ValidateAlignmentParts(trims, errors, warnings, partsToOverride))
            {
                foreach (TrimDescriptor desc in trims)
                {
                    if (desc.AlignmentPart == null)
                    {
                        // A trim without a part gets a new part, which is appended in the same
                        // order as the trims.
                        desc.AlignmentPart = this.Roads[desc.RoadId].Alignments[desc.AlignmentId].TrimAlignment((double)desc.StartLength, (double)desc.EndLength);
                        desc.AlignmentPart.IsHorizontal = desc.IsHorizontal;
                        this.SelectedAlignmentParts.Add(desc.AlignmentPart);
                    }
                    else if (desc.Override)
                    {
                        bool sameRoad = true;
                        bool sameBounds = true;
                        sameRoad &= ReferenceEquals(desc.AlignmentPart.ParentAlignment.ParentRoad, this.Roads[desc.RoadId]);
                        sameRoad &= ReferenceEquals(desc.AlignmentPart.ParentAlignment, this.Roads[desc.RoadId].Alignments[desc.AlignmentId]);
                        sameBounds &= Math.Abs(desc.AlignmentPart.Start - (double)desc.StartLength) < Constants.DeltaInDoubleComparsion;
                        sameBounds &= Math.Abs(desc.AlignmentPart.End - (double)desc.EndLength) < Constants.DeltaInDoubleComparsion;

                        // The part is rebuilt only when its road, alignment or bounds changed.
                        // Bounds within DeltaInDoubleComparsion count as unchanged.
                        if (!(sameRoad && sameBounds))
                        {
                            // Profile indices and user cross-sections are captured before the part
                            // is replaced, because the new trim result does not carry them.
                            int index = this.SelectedAlignmentParts.IndexOf(desc.AlignmentPart);
                            int vertGroupIndex = desc.AlignmentPart.VerticalGroupIndex;
                            int vertProfileIndex = desc.AlignmentPart.VerticalProfileIndex;
                            int topGroupIndex = desc.AlignmentPart.TopologyGroupIndex;
                            int topProfileIndex = desc.AlignmentPart.TopologyProfileIndex;
                            List<CrossSection> crossections = this.SelectedAlignmentParts[index].GetUserCrossections();
                            this.SelectedAlignmentParts[index] = this.Roads[desc.RoadId].Alignments[desc.AlignmentId].TrimAlignment((double)desc.StartLength, (double)desc.EndLength);
                            this.SelectedAlignmentParts[index].IsHorizontal = desc.IsHorizontal;
                            // Settings are carried over only when the alignment is the same one
                            // and the project came from a file. Indices taken from another
                            // alignment would not apply to it.
                            if (sameRoad)
                            {
                                if (this.Source != Sources.None)
                                {
                                    this.SelectedAlignmentParts[index].DefineVerticalProfile(vertGroupIndex, vertProfileIndex);
                                    this.SelectedAlignmentParts[index].VerticalGroupIndex = vertGroupIndex;
                                    this.SelectedAlignmentParts[index].VerticalProfileIndex = vertProfileIndex;
                                    this.SelectedAlignmentParts[index].DefineTopologyProfile(topGroupIndex, topProfileIndex);
                                    this.SelectedAlignmentParts[index].TopologyGroupIndex = topGroupIndex;
                                    this.SelectedAlignmentParts[index].TopologyProfileIndex = topProfileIndex;
                                    this.SelectedAlignmentParts[index].InsertCrossections(crossections);
                                }
                            }
                            desc.AlignmentPart = this.SelectedAlignmentParts[index];
                        }
                    }

                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Final method for road trimming. Fills the provided lists with all
        /// occured errors and warnings (if any).
        /// </summary>
        /// <param name="trim">The trim that should be validated.</param>
        /// <param name="errors">The list for occured errors.</param>
        /// <param name="warnings">The list for corresponding warnings.</param>
        /// <returns>True if there are no errors in input data.</returns>
        public bool GenerateAlignmentPart(TrimDescriptor trim, List<UserMessage> errors, List<UserMessage> warnings)
        {
            if (this.ValidateAlignmentPart(trim, errors, warnings))
            {
                if (trim.AlignmentPart == null)
                {
                    trim.AlignmentPart = this.Roads[trim.RoadId].Alignments[trim.AlignmentId].TrimAlignment((double)trim.StartLength, (double)trim.EndLength);
                    this.SelectedAlignmentParts.Add(trim.AlignmentPart);
                }
                else
                {
                    // The part must already be in SelectedAlignmentParts. If it is not, IndexOf
                    // returns -1 and the assignment throws.
                    int index = this.SelectedAlignmentParts.IndexOf(trim.AlignmentPart);
                    this.SelectedAlignmentParts[index] = this.Roads[trim.RoadId].Alignments[trim.AlignmentId].TrimAlignment((double)trim.StartLength, (double)trim.EndLength);
                }

                return true;
            }

            return false;
        }
        
        /// <summary>
        /// Validates trim list.
        /// </summary>
        /// <param name="trimDescriptors">List of tirms to validate.</param>
        /// <param name="errors">List of found validation errors.</param>
        /// <param name="warnings">List of found validation warnings.</param>
        /// <param name="partsToOverride">List of already existing parts that will be overridden by trims.</param>
        /// <returns>True in case of success, false otherwise.</returns>
        public bool ValidateAlignmentParts(List<TrimDescriptor> trimDescriptors, List<UserMessage> errors, List<UserMessage> warnings, List<AlignmentPart> partsToOverride)
        {
            bool result = true;
            int trimDescriptorIndex = 0;
            foreach (TrimDescriptor trimDescriptor in trimDescriptors)
            {
                if (trimDescriptor.AlignmentPart == null || !trimDescriptor.AlignmentPart.Modified)
                {
                    result &= this.ValidateAlignmentPart(trimDescriptor, errors, warnings, partsToOverride);
                    for (int index = 0; index < trimDescriptorIndex; index++)
                    {
                        TrimDescriptor existing = trimDescriptors[index];
                        if (existing.AlignmentPart == null || !existing.AlignmentPart.Modified)
                        {
                            if (trimDescriptor.RoadId == existing.RoadId && trimDescriptor.AlignmentId == existing.AlignmentId)
                            {
                                // Two half-open ranges overlap when either one's start or end
                                // falls inside the other. Touching ranges such as [0,100) and
                                // [100,200) are not reported. Only earlier entries are compared,
                                // so each pair is checked once.
                                if ((existing.StartLength <= trimDescriptor.StartLength && trimDescriptor.StartLength < existing.EndLength ||
                                existing.StartLength < trimDescriptor.EndLength && trimDescriptor.EndLength <= existing.EndLength) ||
                                (trimDescriptor.StartLength <= existing.StartLength && existing.StartLength < trimDescriptor.EndLength ||
                                trimDescriptor.StartLength < existing.EndLength && existing.EndLength <= trimDescriptor.EndLength))
                                {
                                    UserMessage msg = new UserMessage(Texts.ER_Overlap, new MessageParam(this.Roads[existing.RoadId].Name), new MessageParam(this.Roads[existing.RoadId].Alignments[trimDescriptor.AlignmentId].Name), new MessageParam(trimDescriptor.StartLength, MessageParam.ParamType.Station), new MessageParam(trimDescriptor.EndLength, MessageParam.ParamType.Station));
                                    errors.Add(msg);
                                    result = false;
                                }
                            }
                        }
                    }
                }

                trimDescriptorIndex++;
            }

            return result;
        }

        /// <summary>
        /// Initial method for road trimming. Fills the provided lists with all
        /// occured errors and warnings (if any).
        /// </summary>
        /// <param name="trimDesc">The trim that should be validated.</param>
        /// <param name="errors">The list for occured errors.</param>
        /// <param name="warnings">The list for corresponding warnings.</param>
        /// <returns>True if there are no errors in input data.</returns>
        public bool ValidateAlignmentPart(TrimDescriptor trimDesc, List<UserMessage> errors, List<UserMessage> warnings)
        {
            return this.ValidateAlignmentPart(trimDesc, errors, warnings, new List<AlignmentPart>());
        }

        /// <summary>
        /// Initial method for road trimming. Fills the provided lists with all
        /// occured errors and warnings (if any).
        /// </summary>
        /// <param name="trimDesc">The trim that should be validated.</param>
        /// <param name="errors">The list for occured errors.</param>
        /// <param name="warnings">The list for corresponding warnings.</param>
        /// <param name="partsToOverride">Parts to overriding.</param>
        /// <returns>True if there are no errors in input data.</returns>
        public bool ValidateAlignmentPart(TrimDescriptor trimDesc, List<UserMessage> errors, List<UserMessage> warnings, List<AlignmentPart> partsToOverride)
        {
            bool result = true;

            // Modified parts are accepted as they are. Their bounds and profiles are not checked
            // again.
            if (trimDesc.AlignmentPart != null && trimDesc.AlignmentPart.Modified)
            {
                return result;
            }

            if (trimDesc.RoadId >= this.Roads.Count)
            {
                errors.Add(new UserMessage(Texts.ER_ROAD_NOT_EXIST));
                result = false;
            }
            else if (trimDesc.AlignmentId >= this.Roads[trimDesc.RoadId].Alignments.Count)
            {
                errors.Add(new UserMessage(Texts.ER_ALIGN_NOT_EXIST));
                result = false;
            }
            else                    
            {
                // General length checks
                // A trim of near-zero length is rejected. The tolerance is
                // DeltaInDoubleComparsion.
                if (Math.Abs((double)trimDesc.StartLength - (double)trimDesc.EndLength) < Constants.DeltaInDoubleComparsion)
                {
                    UserMessage msg = new UserMessage(Texts.ER_StartAndEndEqual, new MessageParam(this.Roads[trimDesc.RoadId].Name), new MessageParam(this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Name));
                    errors.Add(msg);
                    result = false;
                }

                if ((double)trimDesc.StartLength > (double)trimDesc.EndLength)
                {
                    UserMessage msg = new UserMessage(Texts.ER_StartLargerThanEnd, new MessageParam(this.Roads[trimDesc.RoadId].Name), new MessageParam(this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Name));
                    errors.Add(msg);
                    result = false;
                }

                // The trim may extend past the alignment start or end only by up to
                // DeltaInDoubleComparsion.
                if ((trimDesc.StartLength < this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Start && Math.Abs((double)trimDesc.StartLength - this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Start) > Constants.DeltaInDoubleComparsion) ||
                (trimDesc.EndLength > this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Start + this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Length && Math.Abs((double)trimDesc.EndLength - (this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Start + this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Length)) > Constants.DeltaInDoubleComparsion))
                {
                    UserMessage msg = new UserMessage(Texts.ER_PartToLong, new MessageParam(this.Roads[trimDesc.RoadId].Name), new MessageParam(this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Name));
                    errors.Add(msg);
                    result = false;
                }


                // Profile specific checks
                bool profileMissing = true;
                double? profMinStation = null;
                double? profMaxStation = null;
                foreach (VerticalProfile prof in this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].VerticalProfile)
                {
                    foreach (ProfAlign align in prof.ProfileAlignments)
                    {
                        if (align.VerticalProjection.Count > 0)
                        {
                            double profStart = align.VerticalProjection[0].StartPoint.X;
                            double profEnd = align.VerticalProjection[align.VerticalProjection.Count - 1].EndPoint.X;

                            if (!profMinStation.HasValue)
                            {
                                profMinStation = profStart;
                            }
                            else
                            {
                                // The HasValue test is always true here, because the first branch
                                // handles null.
                                profMinStation = profStart < profMinStation && profMinStation.HasValue ? profStart : profMinStation;
                            }

                            if (!profMaxStation.HasValue)
                            {
                                profMaxStation = profEnd;
                            }
                            else
                            {
                                profMaxStation = profEnd > profMaxStation && profMaxStation.HasValue ? profEnd : profMaxStation;
                            }

                            // At least one profile alignment must cover the whole trim, within
                            // tolerance. A trim covered only by several profiles joined together
                            // is still reported as missing.
                            if ((profStart <= trimDesc.StartLength || Math.Abs(profStart - (double)trimDesc.StartLength) < Constants.DeltaInDoubleComparsion)
                            && (profEnd >= trimDesc.EndLength || Math.Abs(profEnd - (double)trimDesc.EndLength) < Constants.DeltaInDoubleComparsion))
                            {
                                profileMissing = false;
                            }
                        }
                    }
                }

                if (profileMissing)
                {
                    // No profile geometry at all gives a different error from profiles that exist
                    // but do not reach the trim. The second error reports the available station
                    // range.
                    if (!profMaxStation.HasValue)
                    {
                        UserMessage msg = new UserMessage(Texts.ER_NO_VERTICAL_PROF, new MessageParam(this.Roads[trimDesc.RoadId].Name), new MessageParam(this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Name));
                        errors.Add(msg);
                    }
                    else
                    {
                        UserMessage msg = new UserMessage(Texts.ER_VERT_PROF_NOT_DEF_IN_SCOPE, new MessageParam(this.Roads[trimDesc.RoadId].Name), new MessageParam(this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Name), new MessageParam(profMinStation.HasValue ? profMinStation.Value : 0, MessageParam.ParamType.Station), new MessageParam(profMaxStation.HasValue ? profMaxStation.Value : 0, MessageParam.ParamType.Station));
                        errors.Add(msg);
                    }

                    result = false;
                }
                
                // Overlap checks
                foreach (AlignmentPart path in this.SelectedAlignmentParts)
                {
                    // The trim's own part, parts about to be replaced, parts on other alignments
                    // and modified parts are skipped. This keeps re-validating an unchanged trim
                    // from reporting an overlap with itself.
                    if (trimDesc.AlignmentPart != path && !partsToOverride.Contains(path) && ReferenceEquals(path.ParentAlignment, this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId]) && !path.Modified)
                    {
                        // The first two tests catch a trim start or end inside an existing part.
                        // The last two catch a trim that encloses the part. A trim ending exactly
                        // at path.Start, or starting exactly at path.End, is not an overlap.
                        if ((path.Start <= trimDesc.StartLength && trimDesc.StartLength < path.End) ||
                        (path.Start < trimDesc.EndLength && trimDesc.EndLength <= path.End) || 
                        (path.Start >= trimDesc.StartLength && trimDesc.EndLength > path.Start) || 
                        (path.End > trimDesc.StartLength && trimDesc.EndLength >= path.End))
                        {
                            UserMessage msg = new UserMessage(Texts.ER_Overlap, new MessageParam(this.Roads[trimDesc.RoadId].Name), new MessageParam(this.Roads[trimDesc.RoadId].Alignments[trimDesc.AlignmentId].Name), new MessageParam(trimDesc.StartLength, MessageParam.ParamType.Station), new MessageParam(trimDesc.EndLength, MessageParam.ParamType.Station));
                            errors.Add(msg);
                            result = false;
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Returns amount of road candidates, with actual checks.
        /// </summary>
        /// <returns>Number of roads.</returns>
        public int GetNumberOfAppropriateRoads()
        {
            int number = 0;

            foreach (RoadDefinition roadDef in this.Roads)
            {
                foreach (Alignment align in roadDef.Alignments)
                {
                    // Only alignments with at least one vertical profile are counted, because
                    // trims without one fail validation.
                    if (align.VerticalProfile.Count > 0)
                    {
                        number++;
                    }
                }
            }

            return number;
        }

        /// <summary>
        /// End-point validation of project, validation of each road.
        /// </summary>
        /// <param name="errors">Output containting validation errors.</param>
        /// <param name="warnings">Output containting validation warnings.</param>
        /// <returns>Returns true in case of success, false otherwise.</returns>
        public bool ValidateProject(List<UserMessage> errors, List<UserMessage> warnings)
        {
            foreach (RoadDefinition def in this.Roads)
            {
                foreach (Alignment alignment in def.Alignments)
                {
                    // The list is sorted before new sections take their width and slopes from it.
                    // Start and end sections are appended afterwards, so the list may not be
                    // sorted on return.
                    alignment.PureCrossectionsList.SortCrossSectionsBySTA();
                    CrossSection cs_s = new CrossSection();
                    cs_s.Sta = alignment.Start;
                    cs_s.StaName = alignment.Start.ToString();
                    cs_s.Type = CrossSection.CSType.bridgeStart;
                    cs_s.ParentAlignment = alignment;

                    CrossSection cs_e = new CrossSection();
                    cs_e.Sta = alignment.Start + alignment.Length;
                    cs_e.StaName = cs_e.Sta.ToString();
                    cs_e.Type = CrossSection.CSType.bridgeEnd;
                    cs_e.ParentAlignment = alignment;

                    // Bit flags: 1 means a start section was added and 2 means an end section was
                    // added. That lets the switch below choose among start only (1), end only (2)
                    // and both (3).
                    int wasAdded = 0;

                    // Contains goes by CrossSection equality. A start or end section is added only
                    // if no matching one already exists, so running this again adds nothing more.
                    if (!alignment.PureCrossectionsList.Contains(cs_s))
                    {
                        cs_s.SetAppropriateWidthAndSlopes(alignment.PureCrossectionsList);
                        alignment.PureCrossectionsList.Add(cs_s);
                        wasAdded++;
                    }

                    if (!alignment.PureCrossectionsList.Contains(cs_e))
                    {
                        cs_e.SetAppropriateWidthAndSlopes(alignment.PureCrossectionsList);
                        alignment.PureCrossectionsList.Add(cs_e);
                        wasAdded += 2;
                    }

                    if (wasAdded > 0)
                    {
                        UserMessage msg = new UserMessage(string.Empty, new MessageParam(def.Name), new MessageParam(alignment.Name));
                        switch (wasAdded)
                        {
                            case 1:
                                msg.Message = Texts.WA_CS_START_ADDED;
                                break;
                            case 2:
                                msg.Message = Texts.WA_CS_END_ADDED;
                                break;
                            case 3:
                                msg.Message = Texts.WA_CS_START_END_ADDED;
                                break;
                        }

                        warnings.Add(msg);
                    }
                } 
            }

            // This always returns true. Missing boundary sections are added and reported as
            // warnings, never as errors.
            return true;
        }

        /// <summary>
        /// Returns surface points.
        /// </summary>
        /// <returns>Returns surface points.</returns>
        public List<TopographyPoint> GetTopologyPoints()
        {
            List<TopographyPoint> points = new List<TopographyPoint>();
            if (this.Surfaces != null && this.Surfaces.Count > 0)
            {
                SpaceXYZ rotate = null;

                rotate = this.RotationCenter;

                // Topography and TopographySurfaceId must be set whenever Surfaces is not empty.
                // Otherwise this line or the indexing below throws.
                if (this.Topography.TrimTopography)
                {
                    SpaceXYZ t1 = new SpaceXYZ(this.Topography.TopographyLeftBottomPoint.X, this.Topography.TopographyLeftBottomPoint.Y, 0);
                    SpaceXYZ t2 = new SpaceXYZ(this.Topography.TopographyRightTopPoint.X, this.Topography.TopographyLeftBottomPoint.Y, 0);
                    SpaceXYZ t3 = new SpaceXYZ(this.Topography.TopographyLeftBottomPoint.X, this.Topography.TopographyRightTopPoint.Y, 0);
                    SpaceXYZ t4 = new SpaceXYZ(this.Topography.TopographyRightTopPoint.X, this.Topography.TopographyRightTopPoint.Y, 0);

                    // Rotate topography
                    double pomAlfa = (Math.PI / 2) - this.Topography.TopographyRotationAngle;
                    t3 = GeomUtility.RoatatePoint(t3, t1, pomAlfa);
                    t4 = GeomUtility.RoatatePoint(t4, t2, pomAlfa);

                    // Create polygon from rotated topography plane
                    List<RoadDataModel.Curves.Horizontal.IHorizontalElement> horPol = new List<RoadDataModel.Curves.Horizontal.IHorizontalElement>();
                    horPol.Add(new RoadDataModel.Curves.Horizontal.HorizontalLine(t1, t2, 0));
                    horPol.Add(new RoadDataModel.Curves.Horizontal.HorizontalLine(t2, t4, 0));
                    horPol.Add(new RoadDataModel.Curves.Horizontal.HorizontalLine(t4, t3, 0));
                    horPol.Add(new RoadDataModel.Curves.Horizontal.HorizontalLine(t3, t1, 0));

                    // Trim topography points inside polygon
                    foreach (TopographyPoint p in this.Surfaces[this.Topography.TopographySurfaceId].Points)
                    {
                        if (this.WithinPolygone(horPol, p))
                        {
                            // Points are tested in stored coordinates and only then shifted by the
                            // movement vector. The region is therefore given in unmoved
                            // coordinates.
                            points.Add(GeomUtility.AddXYZ(p, rotate));
                        }
                    }
                }
                else
                {
                    foreach (TopographyPoint p in this.Surfaces[this.Topography.TopographySurfaceId].Points)
                    {
                        points.Add(GeomUtility.AddXYZ(p, rotate));
                    }
                }
            }

            return points;
        }

        /// <summary>
        /// Gets all crosssection from all alignments in all roads.
        /// </summary>
        /// <returns>All road crosssections.</returns>
        public List<CrossSection> GetAllRoadCrossections()
        {
            List<CrossSection> result = new List<CrossSection>();
            CrossSectionCollection collection;
            
            foreach (RoadDefinition roadDef in this.Roads)
            {
                foreach (Alignment align in roadDef.Alignments)
                {
                    collection = align.PureCrossectionsList;
                    collection.SortCrossSectionsBySTA();

                    foreach (CrossSection cs in collection)
                    {
                        result.Add(cs);
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Converts movement information to proper type before road generation.
        /// </summary>
        /// <param name="errors">Errors found.</param>
        /// <param name="warnings">Warnings found.</param>
        /// <returns>True in case of success, false otherwise.</returns>
        private bool PerformDefaultTransform(List<UserMessage> errors, List<UserMessage> warnings)
        {
            // Only a geometric-centre movement is rebuilt from the current parts. Other movement
            // types, or null, are left unchanged.
            if (this.MovementInformation is MovementGeomCenter)
            {
                this.MovementInformation = new MovementGeomCenter(this.SelectedAlignmentParts);
            }

            return true;
        }

        /// <summary>
        /// Checks if point is placed within the hor surface.
        /// </summary>
        /// <param name="plg">The pool of hor lines.</param>
        /// <param name="point">A poin to check.</param>
        /// <returns>True if point is within the surface.</returns>
        private bool WithinPolygone(List<RoadDataModel.Curves.Horizontal.IHorizontalElement> plg, RoadDataModel.Topography.TopographyPoint point)
        {
            int count = 0;
            double calcVal;
            SpaceXYZ newPoint = new SpaceXYZ(point.X, point.Y);

            // This is a ray-casting test with the ray running toward +X. An odd number of edge
            // crossings means the point is inside. The upper endpoint counts and the lower one
            // does not, so a vertex is not counted twice. Horizontal edges are skipped, which also
            // avoids a division by zero below.
            foreach (RoadDataModel.Curves.Horizontal.HorizontalLine line in plg)
            {
                if ((newPoint.Y > Math.Min(line.StartPoint.Y, line.EndPoint.Y)) &&
                    (newPoint.Y <= Math.Max(line.StartPoint.Y, line.EndPoint.Y)) &&
                    (newPoint.X <= Math.Max(line.StartPoint.X, line.EndPoint.X)) &&
                    (line.StartPoint.Y != line.EndPoint.Y))
                {
                    calcVal = ((newPoint.Y - line.StartPoint.Y) * (line.EndPoint.X - line.StartPoint.X) / (line.EndPoint.Y - line.StartPoint.Y)) + line.StartPoint.X;
                    // For a vertical edge the X bound in the condition above already places the
                    // point on the left.
                    if ((line.StartPoint.X == line.EndPoint.X) || (newPoint.X <= calcVal))
                    {
                        count++;
                    }
                }
            }

            if ((count % 2) == 0)
            {
                // the point is not within polygon
                return false;
            }
            else
            {
                // the point is  within polygon
                return true;
            }
        }

        /// <summary>
        /// Performs project rotation to zero point (0, 0, 0).
        /// </summary>
        /// <param name="zeroPoint">point to rotate.</param>
        /// <param name="angle">Value of Z rotation.</param>
        private void RotateToZeroPoint(SpaceXYZ zeroPoint, double angle)
        {
            foreach (RoadDefinition def in this.Roads)
            {
                // Horizon rotation
                foreach (Alignment align in def.Alignments)
                {
                    foreach (RoadDataModel.Curves.Horizontal.IHorizontalElement geom in align.HorizontalProjection)
                    {
                        geom.Rotate(angle, zeroPoint);
                    }
                }
            }

            // Selected rotation
            foreach (AlignmentPart alignment in this.SelectedAlignmentParts)
            {
                foreach (RoadDataModel.Curves.Horizontal.IHorizontalElement geom in alignment.HorizontalProfile)
                {
                    geom.Rotate(angle, zeroPoint);
                }
            }

            // Topo rotation
            if (this.Topography != null)
            {
                // The trim region is cleared because its corners are no longer valid after the
                // surfaces are rotated. The angle π/2 means "no extra rotation" in
                // GetTopologyPoints.
                this.Topography.TopographyRightTopPoint = null;
                this.Topography.TopographyLeftBottomPoint = null;
                this.Topography.TopographyRotationAngle = (Math.PI / 2); // point (1, 0, 0) was used during rotation
            }

            // Topography surfaces rotation
            foreach (Surface surf in this.Surfaces)
            {
                // A new collection is built and assigned, rather than the points being updated in
                // place, because RoatatePoint returns a point.
                PointsCollection pointRotated = new PointsCollection();
                foreach (TopographyPoint p in surf.Points)
                {
                    TopographyPoint rotated = GeomUtility.RoatatePoint(p, zeroPoint, angle);
                    pointRotated.Add(rotated);
                }

                surf.Points = pointRotated;
            }
        }

        /// <summary>
        /// Calculates and precaches data for main alignment polygons.
        /// </summary>
        private void CalcValuesForPolygones()
        {
            foreach (AlignmentPart pp in this.SelectedAlignmentParts)
            {
                pp.GetMainAlignmentPoints();
            }
        }

        /// <summary>
        /// Validates alignment part from list.
        /// </summary>
        /// <param name="roadPart">Part to update.</param>
        /// <param name="errors">Errors list.</param>
        /// <param name="warnings">Warnings list.</param>
        /// <returns>True if no error was found.</returns>
        private bool UpdateAlignmentPart(AlignmentPart roadPart, List<UserMessage> errors, List<UserMessage> warnings)
        {
            return true;
        }

        /// <summary>
        /// Performs verification and completion of road part.
        /// </summary>
        /// <param name="roadPart">Part to verify.</param>
        /// <param name="errors">Error messages.</param>
        /// <param name="warnings">Warning message.</param>
        /// <returns>True if no error was found.</returns>
        private bool ProcessRoadPart(RoadPart roadPart, List<UserMessage> errors, List<UserMessage> warnings)
        {
            bool result = true;

            // Check crossections
            if (roadPart.CrossSections.Count < 3)
            {
                warnings.Add(new UserMessage(Texts.WA_CROSSECTIONS));
            }

            // Profiles checks
            if (roadPart.VerticalProfile != null && roadPart.VerticalProfile.Count != 0)
            {
                double startStation = roadPart.VerticalProfile[0].StartPoint.X;
                double endStation = roadPart.VerticalProfile[roadPart.VerticalProfile.Count - 1].EndPoint.X;
                // The vertical profile must cover the part, within tolerance. A missing or short
                // profile is an error.
                if (!(startStation <= roadPart.Start) && !(Math.Abs(startStation - roadPart.Start) < Constants.DeltaInDoubleComparsion) ||
                    !(endStation >= roadPart.End) && !(Math.Abs(endStation - roadPart.End) < Constants.DeltaInDoubleComparsion))
                {
                    errors.Add(new UserMessage(Texts.ER_VERTICAL_PROFILE));
                    result = false;
                }
            }
            else
            {
                errors.Add(new UserMessage(Texts.ER_VERTICAL_PROFILE));
                result = false;
            }

            // A null topography profile is accepted without any message. An empty or short one
            // only produces a warning.
            if (roadPart.TopologyProfile != null)
            {
                if (roadPart.TopologyProfile.Count != 0)
                {
                    double startStation = roadPart.TopologyProfile[0].StartPoint.X;
                    double endStation = roadPart.TopologyProfile[roadPart.TopologyProfile.Count - 1].EndPoint.X;
                    if (!(startStation <= roadPart.Start) && !(Math.Abs(startStation - roadPart.Start) < Constants.DeltaInDoubleComparsion) ||
                        !(endStation >= roadPart.End) && !(Math.Abs(endStation - roadPart.End) < Constants.DeltaInDoubleComparsion))
                    {
                        warnings.Add(new UserMessage(Texts.WA_TOPO_PROFILE));
                    }
                }
                else
                {
                    warnings.Add(new UserMessage(Texts.WA_TOPO_PROFILE));
                }
            }

            return result;
        }

        /// <summary>
        /// Returns simple default road part.
        /// </summary>
        /// <returns>Default road part.</returns>
        public static RoadPart GetDefaultRoadPart()
        {
            LandXMLProject testProject = new LandXMLProject(new SpaceXYZ(0, 100, 10), new SpaceXYZ(100, 100, 10));
            List<TrimDescriptor> trimDescriptors = new List<TrimDescriptor>();
            // The trim covers stations 0 to 100, the full length of the 100-unit default line.
            TrimDescriptor trimTest = new TrimDescriptor(0, 0, 0, 100, null, false);
            trimTest.RoadId = 0;
            trimTest.AlignmentId = 0;
            trimTest.StartLength = 0;
            trimTest.EndLength = 100;
            trimTest.IsHorizontal = false;
            trimDescriptors.Add(trimTest);
            List<UserMessage> errorValidMsg = new List<UserMessage>();
            // Errors and warnings share one list, which is discarded. Failure shows up only as an
            // empty part list or a null result.
            testProject.GenerateAlignmentParts(trimDescriptors, errorValidMsg, errorValidMsg);
            if (testProject.SelectedAlignmentParts.Count > 0)
            {
                testProject.SelectedAlignmentParts[0].DefineVerticalProfile(0, 0);
                testProject.SelectedAlignmentParts[0].VerticalGroupIndex = 0;
                testProject.SelectedAlignmentParts[0].VerticalProfileIndex = 0;
                testProject.SelectedAlignmentParts[0].TopologyGroupIndex = 0;
                // Topography profile index -1 is used here, while the vertical profile is group 0
                // and profile 0.
                testProject.SelectedAlignmentParts[0].TopologyProfileIndex = -1;

                testProject.GenerateRoads(errorValidMsg, errorValidMsg);
                if (testProject.SelectedRoadParts.Count > 0)
                {
                    return testProject.SelectedRoadParts[0];
                }
            }

            return null;
        }
    }
}
