/*
 * Converts one region of a Civil 3D corridor baseline into a road part of a road data model.
 * BuildRoadObject stores the extension and its units bridge in fields. It then has Build make a
 * LandXMLProject with one road, and BuildAlignment fills that road's single alignment inside one
 * read transaction: horizontal elements from the source alignment, the design profile and an
 * optional terrain profile, and one cross section per region station. Back in BuildRoadObject the
 * project is validated, trimmed to the alignment's default stations, given its profile indexes and
 * turned into roads. BuildRoadObject must run first, because every conversion and Convert's number
 * formatting go through unitsBridge.
 */
using System.Collections.Generic;

using Autodesk.AutoCAD.DatabaseServices;

using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;

using REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.CivilSupport;

using RoadDataModel.Common;
using RoadDataModel.Road;
using RoadDataModel.Curves.Horizontal;

using Autodesk.REX.Common;

using Alignment = RoadDataModel.Road.Alignment;

namespace REX.Bridges.Common.Extension.Civil3D
{
    //---------------------------------------------------------------------------------------------------------------------------//
    public class CivilRoadBuilder
    {
        /// <summary>
        /// Converts between Civil 3D interface units and road model values. It is set by casting
        /// with 'as' in BuildRoadObject, so it is null when the extension's bridge is another type.
        /// </summary>
        private BExtensionCivilUnitsBridge unitsBridge;

        /// <summary>
        /// Gives BuildAlignment the drawing database it opens its transaction on.
        /// </summary>
        private BExtensionCivil3D civil;

        static CivilRoadBuilder()
        { }

        /// <summary>
        /// Default (empty) constructor
        /// </summary>
        public CivilRoadBuilder()
        { }

        /// <summary>
        /// Returns the first generated road part, or null if any stage leaves nothing to continue
        /// with or errors is not empty after validation. The caller's warnings list receives only
        /// what Build adds. Messages from the later validation and generation steps go into the
        /// local list warn, which the caller never sees.
        /// </summary>
        public RoadPart BuildRoadObject(BExtensionCivil3D extensionCivil, ExtendedBaseline baseline, ExtendedRegion region, ComboItem topoProfile, List<UserMessage> errors, List<UserMessage> warnings, string corridorName)
        {
            civil = extensionCivil;
            // Must be assigned before Build, since every element, profile and cross-section
            // conversion below calls unitsBridge.
            unitsBridge = (extensionCivil.Extension.UnitsBridge as BExtensionCivilUnitsBridge);

            // Errors from Build, such as a missing design profile, are already in errors here, so
            // the errors.Count check below stops the build for them as well.
            LandXMLProject proj = Build(baseline, region, topoProfile, corridorName, warnings, errors);
            List<UserMessage> warn = new List<UserMessage>();

            proj.ValidateProject(errors, warn);
            if (proj.Roads.Count > 0 && proj.Roads[0].Alignments.Count > 0 && errors.Count == 0)
            {
                // Trims the first alignment of the first road to its default start and end.
                // BuildAlignment derived these from the region's start and end stations.
                TrimDescriptor td = new TrimDescriptor(0, 0,
                    new System.Nullable<double>(proj.Roads[0].Alignments[0].GetDefaultStart()),
                    new System.Nullable<double>(proj.Roads[0].Alignments[0].GetDefaultEnd()), null);

                List<TrimDescriptor> td_list = new List<TrimDescriptor>();
                td_list.Add(td);

                // Parts are validated before they are generated, both from the same one-element
                // trim list.
                proj.ValidateAlignmentParts(td_list, errors, warn, new List<AlignmentPart>());
                proj.GenerateAlignmentParts(td_list, errors, warn);

                if (proj.SelectedAlignmentParts.Count > 0)
                {
                    // Group 0, profile 0 is the design profile, because ConvertProfile is always
                    // called for it before the terrain profile.
                    proj.SelectedAlignmentParts[0].DefineVerticalProfile(0, 0);
                    // Set VerticalProfile to be Active
                    proj.SelectedAlignmentParts[0].VerticalGroupIndex = 0;
                    proj.SelectedAlignmentParts[0].VerticalProfileIndex = 0;

                    // Topology profile index 1 is used because ConvertProfile adds the design
                    // profile as profile 0 and the terrain profile as profile 1 of the same
                    // vertical profile group. Without a terrain profile there is no topology
                    // profile (index -1).
                    int topologyIndex = topoProfile != null ? 1 : -1;
                    proj.SelectedAlignmentParts[0].DefineTopologyProfile(0, topologyIndex);
                    proj.SelectedAlignmentParts[0].TopologyGroupIndex = 0;
                    proj.SelectedAlignmentParts[0].TopologyProfileIndex = topologyIndex;

                    // Only the first selected road part is returned; if generation fails or
                    // selects nothing, control falls through to return null.
                    if (proj.GenerateRoads(errors, warn))
                    {
                        if (proj.SelectedRoadParts.Count > 0)
                            return proj.SelectedRoadParts[0];
                    }
                }
            }

            // Something's wrong!!!
            return null;
        }
        //-----------------------------------------------------------------------------------------------------------------------//
        private LandXMLProject Build(ExtendedBaseline baseline, ExtendedRegion region, ComboItem topoProfile, string corridorName,
            List<UserMessage> warnings, List<UserMessage> errors)
        {
            // Build creates a project holding exactly one road, named after the corridor.
            // BuildAlignment adds that road's only alignment.
            LandXMLProject proj = new LandXMLProject();
            proj.Source = LandXMLProject.Sources.ClipBoard; //for passing the data between 2 apps must be kind of clipboard
            proj.LoadTopography = false;
            proj.LoadSelectedRoads = true;
            proj.LinearUnit = LandXMLProject.Units.meter;
            RoadDefinition road = new RoadDefinition(proj);
            road.Name = corridorName;
            proj.Roads.Add(road);
            // The alignment is added to road.Alignments inside BuildAlignment, before its
            // transaction commits.
            BuildAlignment(baseline, road, region, topoProfile, warnings, errors);
            return proj;
        }

        /// <summary>
        /// Construct an alignment from layout baseline by copying profile and assembly information. 
        /// </summary>
        private void BuildAlignment(ExtendedBaseline baseline, RoadDefinition road, ExtendedRegion region, ComboItem topoProfile, List<UserMessage> warnings, List<UserMessage> errors)
        {
            Alignment alignment = new Alignment(road);
            alignment.Name = baseline.AlignmentName;
            // Length is measured in interface stations before conversion. For example, a start of
            // 100 and an end of 350 give a converted length of 250.
            alignment.Start = unitsBridge.FromStation(baseline.AlignmentStartingStation);
            alignment.Name = baseline.AlignmentName;
            alignment.Length = unitsBridge.FromStation(baseline.AlignmentEndingStation - baseline.AlignmentStartingStation);
            // Running station passed by ref to every element converter. Each element starts at the
            // current value and then advances it by its own length. For example, from 100, a
            // 120-long line starts at 100 and a following 80-long arc starts at 220, leaving sta
            // at 300.
            double sta = unitsBridge.FromStation(baseline.AlignmentStartingStation);
            // Every object is opened ForRead. The transaction spans the alignment, the profiles
            // and the corridor so that all of them are read while it is open.
            using (Transaction tr = civil.AcadDocumentRef.Database.TransactionManager.StartTransaction())
            {
                // Copy horizontal information from the Civil 3D layout baseline source alignment
                Autodesk.Civil.Land.DatabaseServices.Alignment sourceAlignment = tr.GetObject(baseline.AlignmentObjectId, OpenMode.ForRead) as Autodesk.Civil.Land.DatabaseServices.Alignment;
                Profile sourceProfile = tr.GetObject(baseline.ProfileObjectId, OpenMode.ForRead) as Profile;
                // The terrain profile is opened only when a combo item was given; otherwise
                // topoProf stays null and is never converted.
                Profile topoProf = topoProfile != null ? tr.GetObject(topoProfile.ObjectId, OpenMode.ForRead) as Profile : null;
                // An alignment with no entities leaves the horizontal profile empty, but profiles
                // and cross sections are still converted.
                if (sourceAlignment.Entities.Count > 0)
                {
                    // Walks the entity chain from FirstEntity along EntityAfter until an id of 0,
                    // converting entities in chain order so that sta accumulates correctly.
                    int next = sourceAlignment.Entities.FirstEntity;
                    ConvertEntity(sourceAlignment.Entities.EntityAtId(next), ref sta, alignment.HorizontalProfile);
                    try
                    {
                        int next1 = sourceAlignment.Entities.EntityAtId(next).EntityAfter;
                        while ((next1 = sourceAlignment.Entities.EntityAtId(next).EntityAfter) != 0)
                        {
                            ConvertEntity(sourceAlignment.Entities.EntityAtId(next1), ref sta, alignment.HorizontalProfile);
                            next = next1;
                        }
                    }
                    catch (Autodesk.Civil.EntityNotFoundException ex)
                    {
                        ex.GetType();
                    }
                }

                // Get profile information
                ConvertProfile(sourceProfile, alignment, errors, true);
                // The terrain profile must be converted after the design profile. ConvertProfile
                // then adds it as the second profile of the existing group, which is the index 1
                // that BuildRoadObject relies on.
                if (topoProfile != null) ConvertProfile(topoProf, alignment, errors, false);

                // Get corridor dimensions
                ConvertRegion(region, baseline, alignment, tr);

                road.Alignments.Add(alignment);
                tr.Commit();
            }
            // Default selection stations are set after the transaction.
            // SetAppropriateDefaultStartEndStations receives the caller's warnings list.
            alignment.DefaultSelectionStart = unitsBridge.FromStation(region.StartStation);
            alignment.DefaultSelectionEnd = unitsBridge.FromStation(region.EndStation);
            alignment.SetAppropriateDefaultStartEndStations(warnings);
        }

        /// <summary>
        /// Cross sections are added only when a corridor baseline matches. If none matches,
        /// PureCrossectionsList stays unchanged.
        /// </summary>
        private void ConvertRegion(ExtendedRegion reg, ExtendedBaseline baseline, Alignment alignment, Transaction tr)
        {
            Corridor corridor = tr.GetObject(baseline.Corridor.ObjectId, OpenMode.ForRead) as Corridor;
            Baseline corridorBaseline = null;
            // find the corresponding baseline in corridor
            foreach (Baseline e in corridor.Baselines)
            {
                if (e.AlignmentId == baseline.AlignmentObjectId)
                {
                    if (e.ProfileId == baseline.ProfileObjectId)
                    {
                        // The region count separates corridor baselines that share the same
                        // alignment and profile. The first baseline matching all three tests is
                        // used.
                        if (e.BaselineRegions.Count == baseline.Regions.Count)
                        {
                            corridorBaseline = e;
                            break;
                        }
                    }
                }
            }

            if (corridorBaseline != null)
            {
                //loop through stations and get appropriate crosssection
                for (int i = 0; i < reg.SortedStations.Length; i++)
                {
                    CrossSection crossSection = new CrossSection(alignment);
                    crossSection.Sta = unitsBridge.FromStation(reg.SortedStations[i]);
                    crossSection.StaName = unitsBridge.FormatStation(crossSection.Sta);

                    // The assembly is looked up with the unconverted station, because the corridor
                    // works in interface units.
                    AppliedAssembly appliedAssembly = corridorBaseline.get_AppliedAssembly(reg.SortedStations[i]);

                    // A station without an applied assembly still gets a cross section, holding
                    // only its station.
                    if (appliedAssembly != null)
                    {
                        CalculatedPointCollection points = null;

                        // find points by codes
                        foreach (string code in BExtensionSettings.CrossectionCodes)
                        {
                            points = appliedAssembly.get_PointsByCode(code);
                            if (points != null && points.Count > 0)
                                break;
                        }

                        // When the last code returns null, the cross section for this station is
                        // skipped entirely. This differs from the no-assembly case above.
                        if (points == null)
                            continue;

                        System.Collections.IEnumerator enumerator = points.GetEnumerator();
                        CrossSectionPntCollection leftSection = new CrossSectionPntCollection();
                        while (enumerator.MoveNext())
                        {
                            // convert corridor point to crosssection point
                            CalculatedPoint point = enumerator.Current as CalculatedPoint;
                            // In StationOffsetElevationToBaseline, coordinate 1 is the offset and
                            // coordinate 2 is the elevation; the station at coordinate 0 is not
                            // used.
                            Autodesk.AutoCAD.Geometry.Point3d raw = point.StationOffsetElevationToBaseline;
                            // Despite its name, leftSection collects the points of both sides.
                            // GetLeftDefinition and GetRightDefinition pick each side out of it.
                            leftSection.Add(new CrossSectionPnt(
                                    unitsBridge.FromInterfaceLength(raw.get_Coordinate(1)),
                                    unitsBridge.FromInterfaceLength(raw.get_Coordinate(2))));
                        }

                        // Look for the corridor's points defining slopes and offsets for each side of corridor's road.
                        // For simple asymmetrical corridor we need to get only one definition, 
                        // but some complicated assemblies even in simplest cases has more than 1 leftside/rightside basewidht definition (points with the same codes = Link points)
                        // This code handles some of complicated cases, but we have no ideas how to proper merge asymmetrical assemblies and more complicated.
                        CrossSectionPnt pntLeft = leftSection.GetLeftDefinition();
                        // When no definition is found for a side, that side's offset and slope
                        // keep whatever the CrossSection constructor gave them.
                        if (pntLeft != null)
                        {
                            crossSection.LeftOffset = pntLeft.Offset;
                            crossSection.LeftSlope = pntLeft.Slope;
                        }

                        CrossSectionPnt pntRight = leftSection.GetRightDefinition();
                        if (pntRight != null)
                        {
                            crossSection.RightOffset = pntRight.Offset;
                            crossSection.RightSlope = pntRight.Slope;
                        }

                        // clean-up
                        leftSection.Clear();
                    }

                    alignment.PureCrossectionsList.Add(crossSection);
                }
            }
        }

        /// <summary>
        /// For the design profile (mustBe true), a null profile is reported as an error. For the
        /// terrain profile, a null profile is skipped with no message. When the alignment already
        /// has a vertical profile group, the new profile joins group 0 instead of starting a new
        /// group.
        /// </summary>
        private void ConvertProfile(Profile profile, Alignment alignment, List<UserMessage> errors, bool mustBe)
        {
            if (profile == null)
            {
                if (mustBe)
                    errors.Add(new UserMessage(BCivilIntegration.profilemustBeSet));
                return;
            }

            VerticalProfile vp = null;
            if (alignment.VerticalProfile == null || alignment.VerticalProfile.Count == 0)
            {
                vp = new VerticalProfile();
                vp.Name = profile.Name;
            }
            else
            {
                vp = alignment.VerticalProfile[0];
            }
            ProfAlign p = new ProfAlign();
            p.Name = profile.Name;
            ProfilePVICollection pvis = profile.PVIs;
            System.Collections.IEnumerator enumerator = pvis.GetEnumerator();
            while (enumerator.MoveNext())
            {
                ProfilePVI pvi = enumerator.Current as ProfilePVI;
                PVI pv = new PVI();
                // The PVI's length along the alignment and its X coordinate both take the
                // converted station.
                pv.PviPoint.Length = unitsBridge.FromStation(pvi.Station);
                pv.PviPoint.X = unitsBridge.FromStation(pvi.Station);
                pv.PviPoint.Y = unitsBridge.FromInterfaceElevation(pvi.Elevation);
                // Arc PVIs become circular curves with a length, plus a radius when the curve is
                // ProfileCircular. Parabola PVIs become parabolic curves with a length. Every
                // other PVI type is stored as a plain line with no curve length.
                switch (pvi.PVIType)
                {
                    case ProfileEntityType.Arc:
                        pv.Type = PVI.PVIType.CircCurve;
                        pv.Length = unitsBridge.FromInterfaceLength(pvi.VerticalCurve.Length);
                        ProfileCircular arc = pvi.VerticalCurve as ProfileCircular;
                        if (arc != null)
                        {
                            pv.Radius = unitsBridge.FromInterfaceLength(arc.Radius);
                        }
                        break;
                    case ProfileEntityType.Parabola:
                        pv.Type = PVI.PVIType.ParaCurve;
                        pv.Length = unitsBridge.FromInterfaceLength(pvi.VerticalCurve.Length);
                        break;
                    default:
                        pv.Type = PVI.PVIType.line;
                        break;
                }
                p.PVIPoits.Add(pv);
            }
            vp.ProfileAlignments.Add(p);
            alignment.VerticalProfile.Add(vp);
        }

        /// <summary>
        /// Expands each alignment entity into road model elements in geometric order. Compound
        /// spiral-curve entities add their spirals, arcs or tangent one after another, and each
        /// piece advances sta. SSPSS entities add nothing and leave sta unchanged.
        /// </summary>
        private void ConvertEntity(AlignmentEntity entity, ref double sta,List<IHorizontalElement> horizontalProfile)
        {
            switch (entity.EntityType)
            {
                case AlignmentEntityType.Arc:
                    AlignmentArc arc = null;
                    arc = (entity as AlignmentArc);
                    horizontalProfile.Add(CreateHorizontalArc(arc, ref sta));
                    break;
                case AlignmentEntityType.Error:
                case AlignmentEntityType.Parabola:
                case AlignmentEntityType.Polyline:
                case AlignmentEntityType.Spiral:
                case AlignmentEntityType.SPPC:
                case AlignmentEntityType.SpSpPC:
                case AlignmentEntityType.UNK:
                    // The exception propagates through BuildAlignment and BuildRoadObject to the
                    // caller, so one unsupported entity stops the whole build.
                    throw new System.NotImplementedException("Alignment type: " + entity.EntityType.ToString() + " is not supported");
                case AlignmentEntityType.Line:
                    AlignmentLine line = null;
                    line = (entity as AlignmentLine);
                    horizontalProfile.Add(CreateHorizontalLine(line, ref sta));
                    break;
                case AlignmentEntityType.Cs:
                    {
                        AlignmentSpiral spiral = null;
                        spiral = (entity as AlignmentSpiral);
                        horizontalProfile.Add(CreateHorizontalClothoid(spiral, ref sta));
                    }
                    break;
                case AlignmentEntityType.Scs:
                    {
                        AlignmentSCS scs = null;
                        scs = (entity as AlignmentSCS);
                        horizontalProfile.Add(CreateHorizontalClothoid(scs.SpiralIn, ref sta));
                        horizontalProfile.Add(CreateHorizontalArc(scs.Arc, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(scs.SpiralOut, ref sta));
                    }
                    break;
                case AlignmentEntityType.Scscs:
                    {
                        AlignmentSCSCS scscs = null;
                        scscs = (entity as AlignmentSCSCS);
                        horizontalProfile.Add(CreateHorizontalClothoid(scscs.Spiral1, ref sta));
                        horizontalProfile.Add(CreateHorizontalArc(scscs.Arc1, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(scscs.Spiral2, ref sta));
                        horizontalProfile.Add(CreateHorizontalArc(scscs.Arc2, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(scscs.Spiral3, ref sta));
                    }
                    break;
                case AlignmentEntityType.Scssc:
                    {
                        AlignmentSCSSCS scssc = null;
                        scssc = (entity as AlignmentSCSSCS);
                        horizontalProfile.Add(CreateHorizontalClothoid(scssc.Spiral1, ref sta));
                        horizontalProfile.Add(CreateHorizontalArc(scssc.Arc1, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(scssc.Spiral2, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(scssc.Spiral3, ref sta));
                        horizontalProfile.Add(CreateHorizontalArc(scssc.Arc2, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(scssc.Spiral4, ref sta));
                    }
                    break;
                case AlignmentEntityType.Sts:
                    {
                        AlignmentSTS sts = null;
                        sts = (entity as AlignmentSTS);
                        horizontalProfile.Add(CreateHorizontalClothoid(sts.SpiralIn, ref sta));
                        horizontalProfile.Add(CreateHorizontalLine(sts.Tangent, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(sts.SpiralOut, ref sta));
                    }
                    break;
                case AlignmentEntityType.SSCSS:
                    {
                        AlignmentSSCSS sscss = null;
                        sscss = (entity as AlignmentSSCSS);
                        horizontalProfile.Add(CreateHorizontalClothoid(sscss.Spiral1, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(sscss.Spiral2, ref sta));
                        horizontalProfile.Add(CreateHorizontalArc(sscss.Arc, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(sscss.Spiral3, ref sta));
                        horizontalProfile.Add(CreateHorizontalClothoid(sscss.Spiral4, ref sta));
                    }
                    break;
                case AlignmentEntityType.SSPSS:
                    break;
            }
        }

        /// <summary>
        /// Both line overloads take their points through FromInterfacePoint. They create the
        /// element at the incoming sta and only then add the converted length, so the returned
        /// element's station is its start.
        /// </summary>
        private IHorizontalElement CreateHorizontalLine(AlignmentLine entity, ref double sta)
        {
            SpaceXYZ start = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.StartPoint.X, entity.StartPoint.Y));
            SpaceXYZ end = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.EndPoint.X, entity.EndPoint.Y));
            HorizontalLine line = new HorizontalLine(start, end, sta);
            sta = sta + unitsBridge.FromInterfaceLength(entity.Length);
            return line;
        }

        private IHorizontalElement CreateHorizontalLine(AlignmentSubEntityLine entity, ref double sta)
        {
            SpaceXYZ start = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.StartPoint.X, entity.StartPoint.Y));
            SpaceXYZ end = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.EndPoint.X, entity.EndPoint.Y));
            HorizontalLine line = new HorizontalLine(start, end, sta);
            sta = sta + unitsBridge.FromInterfaceLength(entity.Length);
            return line;
        }

        /// <summary>
        /// Builds a clothoid from a whole spiral entity, copying radii, tangents and totals in
        /// converted units. The element starts at the incoming sta, and sta then grows by the
        /// spiral length.
        /// </summary>
        private IHorizontalElement CreateHorizontalClothoid(AlignmentSpiral entity, ref double sta)
        {
            SpaceXYZ start = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.StartPoint.X, entity.StartPoint.Y));
            SpaceXYZ end = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.EndPoint.X, entity.EndPoint.Y));
            double length = unitsBridge.FromInterfaceLength(entity.Length);
            Clothoid clothoid = new Clothoid(start, end, length, sta);
            clothoid.RadiusEnd = unitsBridge.FromInterfaceLength(entity.RadiusOut);
            clothoid.RadiusStart = unitsBridge.FromInterfaceLength(entity.RadiusIn);
            clothoid.TanShort = unitsBridge.FromInterfaceLength(entity.ShortTangent);
            clothoid.TanLong = unitsBridge.FromInterfaceLength(entity.LongTangent);
            clothoid.TotalX = unitsBridge.FromInterfaceLength(entity.TotalX);
            clothoid.TotalY = unitsBridge.FromInterfaceLength(entity.TotalY);
            // Any exception while reading SPIPoint leaves the clothoid's PI unset; the rest of the
            // element is still returned.
            try
            {
                SpaceXYZ pi = new SpaceXYZ();
                pi.X = unitsBridge.FromInterfaceLength(entity.SPIPoint.get_Coordinate(0));
                pi.Y = unitsBridge.FromInterfaceLength(entity.SPIPoint.get_Coordinate(1));
                clothoid.PI = pi;
            }
            catch (System.Exception)
            { }
            sta = sta + length;
            return clothoid;
        }

        /// <summary>
        /// The sub-entity spiral overload reads SPIPoint without a guard, so an exception there
        /// does leave this method.
        /// </summary>
        private IHorizontalElement CreateHorizontalClothoid(AlignmentSubEntitySpiral entity, ref double sta)
        {
            SpaceXYZ start = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.StartPoint.X, entity.StartPoint.Y));
            SpaceXYZ end = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.EndPoint.X, entity.EndPoint.Y));
            double length = unitsBridge.FromInterfaceLength(entity.Length);
            Clothoid clothoid = new Clothoid(start, end, length, sta);
            clothoid.RadiusEnd = unitsBridge.FromInterfaceLength(entity.RadiusOut);
            clothoid.RadiusStart = unitsBridge.FromInterfaceLength(entity.RadiusIn);
            clothoid.TanShort = unitsBridge.FromInterfaceLength(entity.ShortTangent);
            clothoid.TanLong = unitsBridge.FromInterfaceLength(entity.LongTangent);
            clothoid.TotalX = unitsBridge.FromInterfaceLength(entity.TotalX);
            clothoid.TotalY = unitsBridge.FromInterfaceLength(entity.TotalY);
            clothoid.PI = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.SPIPoint.X, entity.SPIPoint.Y));
            sta = sta + length;
            return clothoid;
        }

        /// <summary>
        /// Both arc overloads set the center and radius in converted units. They advance sta by the
        /// arc length, exactly as the line and clothoid converters do.
        /// </summary>
        private IHorizontalElement CreateHorizontalArc(AlignmentArc entity, ref double sta)
        {
            SpaceXYZ start = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.StartPoint.X, entity.StartPoint.Y));
            SpaceXYZ end = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.EndPoint.X, entity.EndPoint.Y));
            double length = unitsBridge.FromInterfaceLength(entity.Length);
            HorizontalArc arc = new HorizontalArc(start, end, length, sta);
            arc.Center = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.CenterPoint.X, entity.CenterPoint.Y));
            sta = sta + length;
            arc.Radius = unitsBridge.FromInterfaceLength(entity.Radius);
            return arc;
        }

        private IHorizontalElement CreateHorizontalArc(AlignmentSubEntityArc entity, ref double sta)
        {
            SpaceXYZ start = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.StartPoint.X, entity.StartPoint.Y));
            SpaceXYZ end = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.EndPoint.X, entity.EndPoint.Y));
            double length = unitsBridge.FromInterfaceLength(entity.Length);
            HorizontalArc arc = new HorizontalArc(start, end, length, sta);
            arc.Center = unitsBridge.FromInterfacePoint(new SpaceXYZ(entity.CenterPoint.X, entity.CenterPoint.Y));
            sta = sta + length;
            arc.Radius = unitsBridge.FromInterfaceLength(entity.Radius);
            return arc;
        }

        /// <summary>
        /// Wraps a model message as an extension error or warning, depending on isError, with an
        /// empty first argument. Its text comes from ConstructMessage, which needs unitsBridge for
        /// double parameters.
        /// </summary>
        public BExtensionError Convert(UserMessage message, bool isError)
        {
            // display (translated) message
            string msg = ConstructMessage(message);

            return new BExtensionError("", msg,
                isError ? REXErrorLevel.Error : REXErrorLevel.Warning);
        }

        /// <summary>
        /// Fills the message's format placeholders in the order of its parameters. Doubles are
        /// formatted as display length, station or angle; any other value uses ToString, and null
        /// becomes an empty string.
        /// </summary>
        private string ConstructMessage(UserMessage message)
        {
            List<object> list_param = new List<object>();
            foreach (MessageParam i in message.Parameters)
            {
                switch (i.Type)
                {
                    case MessageParam.ParamType.String:
                    case MessageParam.ParamType.File:
                        list_param.Add(i.Value != null ? i.Value.ToString() : string.Empty);
                        break;
                    case MessageParam.ParamType.Station:
                    case MessageParam.ParamType.Length:
                        // A Station or Length parameter is formatted through unitsBridge only when
                        // its value is a double; any other value falls back to ToString.
                        if (i.Value is double)
                        {
                            double i_val = (double)i.Value;

                            if (i.Type == MessageParam.ParamType.Length)
                                list_param.Add(unitsBridge.AsDisplayLength(i_val));
                            else
                                list_param.Add(unitsBridge.AsStation(i_val));
                        }
                        else
                        {
                            list_param.Add(i.Value != null ? i.Value.ToString() : string.Empty);
                        }

                        break;
                    case MessageParam.ParamType.Angle:
                        if (i.Value is double)
                        {
                            double i_val = (double)i.Value;
                            list_param.Add(unitsBridge.AsDisplayAngle(i_val));
                        }
                        else
                        {
                            list_param.Add(i.Value != null ? i.Value.ToString() : string.Empty);
                        }
                        break;
                    // Parameter types not handled above add no argument, so later placeholders
                    // shift down. For example, with parameters [unhandled, String "A"], the text
                    // "A" fills {0}, and a message that uses {1} would fail in string.Format.
                    default:
                        break;
                }
            }


            // string.Format throws FormatException when the message refers to a placeholder index
            // beyond the number of collected arguments.
            return string.Format(message.Message, list_param.ToArray());
        }
    }
}
