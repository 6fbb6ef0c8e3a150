/*
 * Converts walls in both directions between a reference model (RefWall) and the SOLRADEX formwork
 * database. ExportWall reads a wall's constraints, structural layer and axis and maps its levels
 * through LevelSynchronizer. It then writes a new RBCX_WALL record through a data editor and adds
 * the wall's rectangular openings and analytical hole contours as openings linked to the new id.
 * ImportWall opens an existing wall record and reads its attributes and opening ids. It resolves
 * levels, width and material back into reference objects and builds a RefWall with openings.
 * SyncWallMaterial and GetWallElementId act on the existing element found through the wall's
 * unique id, and every method uses the services cached by the constructor.
 */
namespace WallSynchronization
{
    using System;
    using System.Collections.Generic;
    using Autodesk.SOLRADEX.Common;
    using Autodesk.SOLRADEX.Root;
    using Autodesk.SOLRADEX.Formwork;
    using Autodesk.SOLRADEX.Formwork.Enums;
    using Autodesk.SOLRADEX.Formwork.Objects;
    using Autodesk.SOLRADEX.Formwork.Geometry;
    using REX.ModelSynch.Model;
    using REX.ModelSynch.Data;
    using REX.ModelSynch.SolradexFrm.Main;
    using REX.ModelSynch.SolradexFrm.Main.Element;
    using REX.Common.Geometry;
    using REX.ContentGenerator.Families;
    using Identity.Mapping;
    using LevelPlanes;
    using MaterialManagement;
    using SectionSynchronization;
    using LevelSync;
    using Openings;
    using Formwork.Contours;
    using ElementFlags;
    using Function = Autodesk.SOLRADEX.Formwork.Enums.Wall.Function;
    using Subtype = Autodesk.SOLRADEX.Formwork.Enums.Wall.Subtype;
    using RefEdge = Autodesk.SOLRADEX.Formwork.Enums.Position.RefEdge;
    using AxisPosition = Autodesk.SOLRADEX.Formwork.Enums.Position.AxisPosition;
    using Position = Autodesk.SOLRADEX.Formwork.Enums.Position;
    using Opening = Autodesk.SOLRADEX.Formwork.Enums.Opening;

    /// <summary>
    /// Keeps no per-call state: every field is assigned once in the constructor and shared by all
    /// four public methods, so one instance can convert any number of walls.
    /// </summary>
    class WallExporter
    {
        /// <summary>
        /// Failures are reported by adding an error code here and then returning 0, null or false,
        /// depending on the method.
        /// </summary>
        private readonly SolradexErrorStatus errorStatus = null;
        /// <summary>
        /// Supplies the formwork services: the database edit service, and the width service used to
        /// register and look up wall thicknesses.
        /// </summary>
        private readonly IRbctDotRcad solradex = null;
        /// <summary>
        /// Supplies the wall service, and is passed to ContourSync for the point and curve
        /// transforms into the wall's local frame.
        /// </summary>
        private readonly IRbcxDotService rbcxService = null;
        private readonly UniqueIdMapper idMapper = null;
        private readonly UnitConverter unitConverter = null;
        private readonly LevelPlaneResolver levelResolver = null;
        private readonly MaterialManager materialManager = null;
        private readonly SectionConverter sectionConverter = null;
        private readonly LevelSynchronizer levelSynchronizer = null;
        private readonly OpeningExporter openingExporter = null;

        /// <summary>
        /// Cached from solradex and rbcxService in the constructor so each method can create data
        /// editors and read wall axes without fetching the services again.
        /// </summary>
        private readonly IRbcxDotDbEditService dbEditService = null;
        private readonly IRbcxDotWallService wallService = null;

        /// <summary>
        /// Both A_Solradex and A_Rbcx are dereferenced here to fetch the cached services, so they
        /// must be non-null; the remaining collaborators are stored without checks.
        /// </summary>
        public WallExporter(SolradexErrorStatus A_ES, IRbctDotRcad A_Solradex, IRbcxDotService A_Rbcx,
            UniqueIdMapper A_IdU, UnitConverter A_UU, LevelPlaneResolver A_LU,
            MaterialManager A_MU, SectionConverter A_SU, LevelSynchronizer A_TU,
            OpeningExporter A_OU)
        {
            errorStatus = A_ES;
            solradex = A_Solradex;
            rbcxService = A_Rbcx;

            // Must follow the assignments above, because solradex and rbcxService are the sources
            // of these two services.
            dbEditService = solradex.GetFormworkDbEditService();
            wallService = rbcxService.GetWallService();

            idMapper = A_IdU;
            unitConverter = A_UU;
            levelResolver = A_LU;
            materialManager = A_MU;
            sectionConverter = A_SU;
            levelSynchronizer = A_TU;
            openingExporter = A_OU;
        }

        /// <summary>
        /// Create solradex wall element from ref. wall element.
        /// </summary>
        /// <param name="b">The source ref. element.</param>
        /// <returns>The identifier of the new solradex element.</returns>
        public int ExportWall(RefWall b)
        {
            // Stays 0 on every early exit, so 0 is the value callers see when no element id is
            // reported.
            int wallId = 0;

            // Only tops tied to a level or given as a fixed height can be expressed; any other top
            // constraint type gets an error and no element is created.
            if (b.topConstraint.type != ParamType.LevelReference && b.topConstraint.type != ParamType.fixVal) // add boundery to curve and level that solradex can handle
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.SolradexModelDoNotSupportThisKindOfElement);
                return 0;
            }

            bool bOut = false;

            // The location curve is the wall axis; its endpoints are written as the wall geometry
            // and also define the local frame used for the openings.
            SynCurve curve = b.location.curve; // axis
            RefLevel level1 = b.baseConstraint.LevelRef;
            double offset2 = 0.0, offset1 = b.baseConstraint.Offset;
            RefLevel level2;
            // A fixed-height top is expressed relative to the base level. For example, base offset
            // 0.5 and unconnected height 3.0 give a top on the same level at offset 3.5, in
            // internal units.
            if (b.topConstraint.type == ParamType.fixVal)
            {
                level2 = level1;
                offset2 = offset1 + b.unconnectedHeight;
            }
            else
            {
                level2 = b.topConstraint.Level.LevelRef;
                offset2 = b.topConstraint.Level.Offset;
            }

            double width;
            REXFamilyType_Material mat;
            double a, b2;
            // Only the thickness and material of the structural layer are used below; a wall type
            // without a structural layer is rejected before any record is created.
            bOut = b.wallType.layerArr.GetStructuralLayer(out width, out mat, out a, out b2);
            if (!bOut)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.SolradexModelDoNotSupportThisKindOfElement);
                return 0;
            }

            // Reset to true so the &= below reflects only the result of the level lookup.
            bOut = true;

            // Get solradex heights of ref. wall levels.
            int wallHeightLevelId1, wallHeightLevelId2, wallTopHeightLevelId;
            double wallHeightLevelOffset1, wallHeightLevelOffset2;
            // Maps both reference levels onto SOLRADEX level ids plus level offsets;
            // wallTopHeightLevelId becomes the storey of the wall. The result is only checked at
            // 133, after the width and material styles have been registered.
            bOut &= this.levelSynchronizer.TryGetLevelRelation(level1, level2, out wallHeightLevelId1, out wallHeightLevelOffset1, out wallHeightLevelId2, out wallHeightLevelOffset2, out wallTopHeightLevelId);

            // The reference offsets are converted from internal units and added to the offsets
            // returned by the level relation. For example, a converted base offset of 0.2 plus a
            // relation offset of 0.1 puts the foothold at 0.3.
            double wallHeightLevelOffset = this.unitConverter.FromInternal(offset1) + wallHeightLevelOffset1; // foothold level is baseLevel in solradex
            double wallTopHeightLevelOffset_ = this.unitConverter.FromInternal(offset2) + wallHeightLevelOffset2;

            // Default properties of the solradex wall element
            Function wallFunction = Function.Standard;
            // Fixed defaults written for every exported wall: a standard function and subtype,
            // centred axis alignment with zero distance, and a top foothold edge.
            RefEdge footholdRefEdge = RefEdge.TOP;
            Subtype wallSubtype = Subtype.Standard;
            AxisPosition axisPosition = AxisPosition.Center;
            double axisDistance = 0.0;

            // Get formwork style data from assigned formwork wall type.
            int wallFormworkStyleId = this.solradex.GetFormworkService().GetWidthService().AddWidth(this.unitConverter.FromInternal(width));
            // Maps the layer material to a SOLRADEX material style id.
            int wallMaterialStyleId = this.materialManager.ResolveMaterialId(mat);

            if (!bOut)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
                return 0;
            }

            bool bFunOut = false;

            // Set active storey
            this.levelSynchronizer.SetActiveStorey(wallTopHeightLevelId);

            // Create new solradex wall element
            IRbcxDotIDataEditor wallDataEditor = this.dbEditService.CreateIDataEditor(eRBCX_OBJ.RBCX_WALL, eRBCX_EDITOR.SET);
            // Create yields the new element id, which is both the return value and the host id of
            // every opening added below; Open(true) makes the record writable.
            wallId = wallDataEditor.Create();
            wallDataEditor.Open(true);
            IRbcxDotData wallData = wallDataEditor.GetData();

            // Set solradex wall element's instance properties with data above (default properties).
            bool bWallDatatOut = true;
            bWallDatatOut &= wallData.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_BASE, eRBCX_PAR.RBCX_PAR_OBJID, wallTopHeightLevelId);
            bWallDatatOut &= wallData.SetEnumValue(eRBCX_ATT.RBCX_ATT_FUNCTION, eRBCX_PAR.RBCX_PAR_TYPE, wallFunction);
            bWallDatatOut &= wallData.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_OBJID, wallHeightLevelId1);
            bWallDatatOut &= wallData.SetDoubleValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, wallHeightLevelOffset);
            bWallDatatOut &= wallData.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_OBJID, wallHeightLevelId2);
            bWallDatatOut &= wallData.SetDoubleValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, wallTopHeightLevelOffset_);
            bWallDatatOut &= wallData.SetEnumValue(eRBCX_ATT.RBCX_ATT_FOOTHOLD, eRBCX_PAR.RBCX_PAR_TYPE, footholdRefEdge);
            bWallDatatOut &= wallData.SetEnumValue(eRBCX_ATT.RBCX_ATT_F_SUBTYPE, eRBCX_PAR.RBCX_PAR_TYPE, wallSubtype);
            bWallDatatOut &= wallData.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_F_STYLE, eRBCX_PAR.RBCX_PAR_OBJID, wallFormworkStyleId);
            bWallDatatOut &= wallData.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_M_STYLE, eRBCX_PAR.RBCX_PAR_OBJID, wallMaterialStyleId);
            bWallDatatOut &= wallData.SetLongValue(eRBCX_ATT.RBCX_ATT_M_LAYERS, eRBCX_PAR.RBCX_PAR_TYPE, ElementFlagsProvider.GetLayerFlags());
            bWallDatatOut &= wallData.SetEnumValue(eRBCX_ATT.RBCX_ATT_ALIGN, eRBCX_PAR.RBCX_PAR_POSITION, axisPosition);
            bWallDatatOut &= wallData.SetDoubleValue(eRBCX_ATT.RBCX_ATT_ALIGN, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, axisDistance);

            IRbcxDotAttribute axisAttribute = null;

            // Fetches the geometry attribute by ref so that WriteCurveEndpoints can fill the axis
            // endpoints before Close saves the record.
            bWallDatatOut &= wallData.GetAttribute(eRBCX_ATT.RBCX_ATT_GEOMETRY, ref axisAttribute);

            // Set solradex wall element's axis geometry data.
            bFunOut = ContourSync.WriteCurveEndpoints(this.unitConverter, curve, ref axisAttribute);

            if (!bWallDatatOut) this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlySet);

            // Closing saves the record whether or not a setter failed. When the geometry write
            // failed, the method then returns 0 even though the record has already been saved.
            wallDataEditor.Close(); // Save new data to document

            if (!bFunOut)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromRefModelToSolradex);
                return 0;
            }

            // Local coordinate system of the wall.
            double baseElevation = b.baseConstraint.LevelRef.m_elevation + b.baseConstraint.Offset;

            // Builds the plan frame of the wall: axis = end minus start, normal = axis turned 90°
            // counterclockwise (-dy, dx), up = Z. For a wall from (0,0) to (4,0), this gives axis
            // (1,0,0) and normal (0,1,0) after normalising.
            RbctDotVector3d axisVector = new RbctDotVector3d(this.unitConverter.FromInternal(curve.LastPoint.x - curve.FirstPoint.x), this.unitConverter.FromInternal(curve.LastPoint.y - curve.FirstPoint.y), 0.0);
            RbctDotVector3d normalVector = new RbctDotVector3d(this.unitConverter.FromInternal(-(curve.LastPoint.y - curve.FirstPoint.y)), this.unitConverter.FromInternal(curve.LastPoint.x - curve.FirstPoint.x), 0.0);
            RbctDotVector3d upVector = new RbctDotVector3d(0.0, 0.0, 1.0);
            axisVector = axisVector.GetNormal();
            normalVector = normalVector.GetNormal();
            upVector = upVector.GetNormal();

            // The origin is the wall's start point, raised by the base level elevation and base
            // offset so that local z = 0 lies at the wall's base.
            REXxyz baseOrigin = new REXxyz(curve.FirstPoint.x, curve.FirstPoint.y, curve.FirstPoint.z + b.baseConstraint.LevelRef.m_elevation + b.baseConstraint.Offset);
            // This matrix relates world coordinates to the wall frame, and every opening transform
            // below goes through it.
            RbctDotMatrix3d matrixBase = RbctDotMatrix3d.AlignCoordinateSystem(this.unitConverter.XyzToPoint3d(baseOrigin), axisVector, normalVector, upVector);

            // Add rectangular openings of ref element to solradex element.
            {
                // Only openings flagged IsRectangle are handled in this loop; other openings in
                // openingsArray are skipped here.
                foreach (DataOpening openingsDataInfo in b.openingsArray)
                {
                    RefOpening openingsInfo = openingsDataInfo.OpeningRef;

                    if (openingsInfo.IsRectangle)
                    {
                        // The two stored points are used as diagonal corners. Width is their
                        // separation along the local axis (x), and height is their separation in
                        // local z. For example, local corners (1,0,0.9) and (2.2,0,2.1) give a
                        // width of 1.2 and a height of 1.2.
                        RbctDotPoint3d location0 = this.unitConverter.XyzToPoint3d(openingsInfo.rectangle[0]);
                        RbctDotPoint3d location1 = this.unitConverter.XyzToPoint3d(openingsInfo.rectangle[1]);

                        RbctDotPoint3d locationOpening0 = ContourSync.PointToLocal(this.rbcxService, matrixBase, location0);
                        RbctDotPoint3d locationOpening1 = ContourSync.PointToLocal(this.rbcxService, matrixBase, location1);

                        double dOpeningWidth = System.Math.Abs(locationOpening0.x - locationOpening1.x);
                        double dOpeningHeight = System.Math.Abs(locationOpening0.z - locationOpening1.z);

                        // The distance from the lower corner's world z to the converted base
                        // elevation. For example, a sill 0.9 above the base gives 0.9, which
                        // becomes the opening's LocationDistance.
                        double dHorizontalDistance = System.Math.Abs(System.Math.Min(location0.z, location1.z) - this.unitConverter.FromInternal(baseElevation));

                        String strName = null;
                        OpeningSection.eOpeningSectionType eRectType = OpeningSection.eOpeningSectionType.Rectangular;

                        // Each opening gets its own rectangular section; AddOpeningSection returns
                        // the section id that the wall opening refers to.
                        OpeningSection rectSection = new OpeningSectionRectangular(eRectType);
                        rectSection.Name = strName;
                        ((OpeningSectionRectangular)rectSection).B = dOpeningWidth;
                        ((OpeningSectionRectangular)rectSection).H = dOpeningHeight;

                        int rectSectionId = this.openingExporter.OpeningSectionService.AddOpeningSection(rectSection);

                        // Links the opening to the wall created above, so this step depends on
                        // Create having already produced wallId.
                        WallOpeningLinkedToWall rectOpening = new WallOpeningLinkedToWall(rectSectionId, wallId);
                        rectOpening.LocationType = Opening.LocationType.FromEnd;
                        rectOpening.LocationDistance = dHorizontalDistance;
                        rectOpening.HorizontalPosition = Position.HorizontalFoothold.Center;

                        // The insertion point is the midpoint of the two world corners, reduced to
                        // 2D.
                        rectOpening.InsertionPoint = location0.GetMiddlePoint(location1).ToRbctDotPoint2d;

                        this.openingExporter.OpeningService.AddWallOpening(rectOpening);
                    }
                }
            }

            /// Add openings to solradex element.
            {
                // Only the first entry of singleWallArrayList is read for holes; a null model, a
                // null list or an empty list skips this step.
                if (b.analyticalModel != null)
                {
                    if (b.analyticalModel.singleWallArrayList != null)
                    {
                        if (b.analyticalModel.singleWallArrayList.Count >= 1)
                        {
                            List<DataCurveArray> holesCurveArrayList = b.analyticalModel.singleWallArrayList[0].holesCurveArrayList;

                            foreach (DataCurveArray holesCurveArray in holesCurveArrayList)
                            {
                                // Each hole's curves are transformed into the wall frame and then
                                // joined into a contour, with 'Y' passed to CurvesToContour.
                                List<SynCurve> wallOpeningCurve = ContourSync.TransformCurves(this.rbcxService, this.unitConverter, matrixBase, holesCurveArray.curveArray);

                                Contour contur = null;
                                ContourSync.CurvesToContour(this.unitConverter, 'Y', wallOpeningCurve, out contur);

                                String name = null;
                                OpeningSection.eOpeningSectionType eBoxType = OpeningSection.eOpeningSectionType.ArbitraryWithRectangularInterior;

                                OpeningSection section = new OpeningSectionArbitrary(eBoxType);
                                section.Name = name;
                                ((OpeningSectionArbitrary)section).Contour = contur;

                                // The section is registered first, because its extents and body
                                // are read back from the section service by id.
                                int openingSectionId = this.openingExporter.OpeningSectionService.AddOpeningSection(section);

                                double locationZDifference_ = 0.0;

                                RbctDotPoint3d locationDifferenceMoveVector = new RbctDotPoint3d();
                                RbctDotPoint2d min = null; RbctDotPoint2d max = null;
                                this.openingExporter.OpeningSectionService.GetOpeningSectionExtents(openingSectionId, ref min, ref max);
                                // The centre of the registered section is the midpoint of its
                                // min/max extents.
                                RbctDotPoint2d openingCenterPoint = min.GetMiddlePoint(max);

                                // When the section service returns no body, or an empty one, the
                                // distance stays 0 and the insertion point stays a
                                // default-constructed point.
                                Contour openingContour = this.openingExporter.OpeningSectionService.GetOpeningSectionBody(openingSectionId);
                                if (openingContour != null)
                                {
                                    if (openingContour.Count > 0)
                                    {
                                        // Shifts the first start point of the local contour by the
                                        // offset from the body's first start point to the extents
                                        // centre, giving the hole centre in section coordinates.
                                        RbctDotVector3d differenceMove = new RbctDotVector3d(openingContour[0].Start.ToRbctDotPoint3d, openingCenterPoint.ToRbctDotPoint3d);
                                        RbctDotPoint2d openingHitPoint2D = (contur[0].Start.ToRbctDotPoint3d + differenceMove).ToRbctDotPoint2d;
                                        // The section's 2D y becomes local z (local y = 0), so the
                                        // point lies in the wall plane before TransformPoint maps
                                        // it back into world coordinates.
                                        RbctDotPoint3d openingHitPoint3D = new RbctDotPoint3d(openingHitPoint2D.x, 0.0, openingHitPoint2D.y);

                                        locationDifferenceMoveVector = ContourSync.TransformPoint(matrixBase, openingHitPoint3D);

                                        // Subtracts half the extent height to reach the bottom of
                                        // the hole, then measures from the base elevation. For
                                        // example, a centre at z 2.0 with an extent height of 1.0
                                        // and a base at 0 gives 1.5.
                                        double opeiningLocationZDifference = locationDifferenceMoveVector.z - (max.y - min.y) / 2;
                                        locationZDifference_ = System.Math.Abs(opeiningLocationZDifference - this.unitConverter.FromInternal(baseElevation));
                                    }
                                }

                                WallOpeningLinkedToWall solradexOpening = new WallOpeningLinkedToWall(openingSectionId, wallId);
                                solradexOpening.LocationType = Opening.LocationType.FromEnd;
                                solradexOpening.LocationDistance = locationZDifference_;
                                solradexOpening.HorizontalPosition = Position.HorizontalFoothold.Center;

                                solradexOpening.InsertionPoint = locationDifferenceMoveVector.ToRbctDotPoint2d;

                                // The returned opening id is not checked, so an opening that fails
                                // to add does not affect the wall id returned.
                                int wallOpeningId = this.openingExporter.OpeningService.AddWallOpening(solradexOpening);
                            }
                        }
                    }
                }
            }

            return wallId;
        }

        /// <summary>
        /// Create ref wall element from solradex wall element.
        /// </summary>
        /// <param name="b">The ref. levels of the model.</param>
        /// <param name="e">The identifier of the source solradex element.</param>
        /// <returns>The new ref element.</returns>
        public RefWall ImportWall(List<RefLevel> b, int e)
        {
            // Returns null on every failure path; a wall is built only after the record, axis,
            // levels and geometry have all been read.
            RefWall refWall = null;

            // Get solradex geometry data
            Function wallFunction = Function.Standard;

            int axisGeometryLineId = 0;
            double axisGeometryLineBaseLineOffset = 0.0;

            int axisGeometryLineHeightLineId = 0;
            double axisGeometryLineHeightLineOffset = 0.0;

            RefEdge footholdRefEdge = RefEdge.TOP;
            Subtype wallSubtype = Subtype.Standard;

            int wallFormworkStyleId = 0, wallMaterialStyleId = 0;
            double wallAxisDistance = 0.0;
            AxisPosition axisPosition = AxisPosition.Center;
            int openingId = 0;
            List<int> openings = new List<int>();

            // Uses the same editor kind as the export, bound to the existing id e; Open(false)
            // reads it, and a failed open returns null without an error code.
            IRbcxDotIDataEditor wallDataEditor = dbEditService.CreateIDataEditor(eRBCX_OBJ.RBCX_WALL, eRBCX_EDITOR.SET);

            wallDataEditor.SetId(e);
            if (!wallDataEditor.Open(false))
                return null;
            IRbcxDotData wallData = wallDataEditor.GetData();
            if (wallData == null)
            {
                wallDataEditor.Close();
                return null;
            }

            // Get solradex geometry data

            bool bWallDataOut = true;

            int eElementType = 0;
            // The icon object id must equal the R_WALL spec; any other element kind closes the
            // editor and is rejected.
            bWallDataOut &= wallData.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_ICON, eRBCX_PAR.RBCX_PAR_OBJID, ref eElementType);
            if (eElementType != (int)eRBCX_SPEC.RBCX_SPEC_R_WALL)
            {
                wallDataEditor.Close();

                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                return null;
            }

            // Enum values pass through an int initialised from the default, then are cast back to
            // the typed enum; the same pattern is repeated for foothold, subtype and alignment.
            int iWallFunction = (int)wallFunction;
            bWallDataOut &= wallData.GetEnumValue(eRBCX_ATT.RBCX_ATT_FUNCTION, eRBCX_PAR.RBCX_PAR_TYPE, ref iWallFunction);
            wallFunction = (Function)iWallFunction;

            bWallDataOut &= wallData.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_OBJID, ref axisGeometryLineId);
            bWallDataOut &= wallData.GetDoubleValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, ref axisGeometryLineBaseLineOffset);

            bWallDataOut &= wallData.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_OBJID, ref axisGeometryLineHeightLineId);
            bWallDataOut &= wallData.GetDoubleValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, ref axisGeometryLineHeightLineOffset);

            int iFootholdRefEdge = (int)footholdRefEdge;
            bWallDataOut &= wallData.GetEnumValue(eRBCX_ATT.RBCX_ATT_FOOTHOLD, eRBCX_PAR.RBCX_PAR_TYPE, ref iFootholdRefEdge);
            footholdRefEdge = (RefEdge)iFootholdRefEdge;

            int iWallSubtype = (int)wallSubtype;
            bWallDataOut &= wallData.GetEnumValue(eRBCX_ATT.RBCX_ATT_F_SUBTYPE, eRBCX_PAR.RBCX_PAR_TYPE, ref iWallSubtype);
            wallSubtype = (Subtype)iWallSubtype;

            bWallDataOut &= wallData.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_F_STYLE, eRBCX_PAR.RBCX_PAR_OBJID, ref wallFormworkStyleId);
            bWallDataOut &= wallData.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_M_STYLE, eRBCX_PAR.RBCX_PAR_OBJID, ref wallMaterialStyleId);

            int iAxisPosition = (int)axisPosition;
            bWallDataOut &= wallData.GetEnumValue(eRBCX_ATT.RBCX_ATT_ALIGN, eRBCX_PAR.RBCX_PAR_POSITION, ref iAxisPosition);
            axisPosition = (AxisPosition)iAxisPosition;

            bWallDataOut &= wallData.GetDoubleValue(eRBCX_ATT.RBCX_ATT_ALIGN, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, ref wallAxisDistance);


            // Counts the opening attributes, then collects each one's object id. A null attribute
            // or a failed read marks the data as bad, but the loop continues and the remaining ids
            // are still collected.
            int openingAttCount = 0;

            bWallDataOut &= wallData.GetAttributeNumber(eRBCX_ATT.RBCX_ATT_OPENINGS, ref openingAttCount);

            for (int i = 0; i < openingAttCount; i++)
            {
                IRbcxDotAttribute openingAttInfo = wallData.GetAttribute(eRBCX_ATT.RBCX_ATT_OPENINGS, i);

                if (openingAttInfo == null)
                {
                    bWallDataOut = false;
                    continue;
                }

                bool bOut;
                bOut = openingAttInfo.GetObjectIdValue(eRBCX_PAR.RBCX_PAR_OBJID, ref openingId, -1);
                if (bOut)
                    openings.Add(openingId);
                else
                    bWallDataOut = false;
            }

            // Bad attribute data is only logged; the import continues with whatever values were
            // read.
            if (!bWallDataOut)
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlySet);

            // The editor is closed before the axis is read through the wall service, so the record
            // is not held open during the rest of the import.
            wallDataEditor.Close();

            RbctDotSegment2d wallSingleCurve = wallService.GetWallAxis(e);

            if (wallSingleCurve == null)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToGetRelevantDataFromSolradex);
                return null;
            }

            // Only standard function and subtype walls are imported; this check runs after the
            // data has been read, so the editor is already closed when it rejects.
            if (wallFunction != Function.Standard || wallSubtype != Subtype.Standard)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                return null;
            }

            // Get ref level of axis element - constraint 1
            RefLevel refAxisLevelConstraint1 = this.levelResolver.FindLevel(b, axisGeometryLineId);
            double refAxisLevelConstraint1OffsetValue = this.unitConverter.ToInternal(axisGeometryLineBaseLineOffset);

            // Get ref level of axis element - constraint 2
            RefLevel refAxisLevelConstraint2 = this.levelResolver.FindLevel(b, axisGeometryLineHeightLineId);
            double refAxisLevelConstraint2OffsetValue = this.unitConverter.ToInternal(axisGeometryLineHeightLineOffset);

            if (refAxisLevelConstraint1 == null || refAxisLevelConstraint2 == null)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                return null;
            }

            /// Get solradex width.
            double widthNumber = 0.0;
            // Looks up the thickness of the wall's formwork style and then converts it to internal
            // units for the reference layer.
            this.solradex.GetFormworkService().GetWidthService().GetThicknessOfWidth(wallFormworkStyleId, ref widthNumber);
            // Get ref. width
            double wtidhNumberSolradex = this.unitConverter.ToInternal(widthNumber);

            /// Get ref. mat. style
            REXFamilyType_Material wallMaterialStyle = this.materialManager.CreateFamilyTypeFromMaterial(wallMaterialStyleId);

            // Get refAxisElement
            SynCurve wallCurve = ContourSync.SegmentToCurve(unitConverter, wallSingleCurve);
            if (wallCurve == null)
            {
                this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromSolradexToRefModel);
                return null;
            }

            refWall = new RefWall();
            refWall.location.curve = wallCurve;

            refWall.baseConstraint.LevelRef = refAxisLevelConstraint1;
            refWall.topConstraint.Level.LevelRef = refAxisLevelConstraint2;
            // Every imported top is level-referenced, so a wall exported with a fixed height comes
            // back as a top on the base level with an absolute offset.
            refWall.topConstraint.type = ParamType.LevelReference;

            refWall.baseConstraint.Offset = refAxisLevelConstraint1OffsetValue;
            refWall.topConstraint.Level.Offset = refAxisLevelConstraint2OffsetValue;

            // Create wall width
            DataLayer wallLayer = new DataLayer(wtidhNumberSolradex, true);
            wallLayer.MaterialFT.ft = wallMaterialStyle; // Set mat. style

            // Update ref wall object
            refWall.wallType.layerArr.AddLayer(wallLayer);
            // The type name is the internal thickness with three decimals, e.g. 0.25 becomes
            // "0.250".
            refWall.wallType.name = String.Format("{0:0.000}", wtidhNumberSolradex);

            foreach (int opening in openings)
            {
                // The opening reference height is the base level elevation plus the base offset,
                // in internal units.
                double absoluteReferenceLevel = refAxisLevelConstraint1.m_elevation + refAxisLevelConstraint1OffsetValue;
                bool useRectangularOpening = true;
                // Each opening is rebuilt as a rectangular reference opening relative to the wall
                // curve and both levels.
                RefOpening refOpening = this.openingExporter.BuildWallOpening(opening, wallCurve, absoluteReferenceLevel, refAxisLevelConstraint1, refAxisLevelConstraint2, useRectangularOpening);
                // A null result logs an error for that opening only; the remaining openings and
                // the wall itself are still returned.
                if (refOpening != null)
                {
                    DataOpening dataOpening = new DataOpening();
                    dataOpening.OpeningRef = refOpening;

                    refWall.openingsArray.Add(dataOpening);
                }
                else
                {
                    this.errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                }
            }

            // Attaches the unique id mapped from the SOLRADEX element id e, which is the key
            // SyncWallMaterial and GetWallElementId later use to find the element.
            refWall.UnId = this.idMapper.GetUniqueIdForElement(e);

            return refWall;
        }

        /// <summary>
        /// Synchronizes ref wall element with solradex wall element
        /// </summary>
        /// <param name="b">Input ref. element which is synchronized with solradex element</param>
        /// <returns>True, if synchronization was succesfull</returns>
        public bool SyncWallMaterial(RefWall b)
        {
            // The editor is created unbound and handed to CommonUtil together with the wall's
            // unique id, which identifies the target element.
            IRbcxDotIDataEditor wallDataEditor = dbEditService.CreateIDataEditor(eRBCX_OBJ.RBCX_WALL, eRBCX_EDITOR.SET);

            REX.ModelSynch.UniqueId elementRefUid = b.UnId;
            double width, a, b2;
            REXFamilyType_Material mat;
            // Returns false without adding an error when the wall type has no structural layer or
            // that layer has no material.
            if (!b.wallType.layerArr.GetStructuralLayer(out width, out mat, out a, out b2) || mat == null)
                return false;

            return CommonUtil.SetMaterialId(this.errorStatus, this.idMapper, materialManager, wallDataEditor, elementRefUid, mat);
        }

        /// <summary>
        /// Remove solradex element
        /// </summary>
        /// <param name="b">Input ref. element which is removed from solradex model</param>
        /// <returns>The result of the removal.</returns>
        public int GetWallElementId(RefWall b)
        {
            // Passes the wall's unique id to CommonUtil.EraseFormworkElement for a wall-type
            // element and returns that call's integer result unchanged.
            return CommonUtil.EraseFormworkElement(b.UnId, solradex, this.idMapper, dbEditService, eRBCX_OBJ.RBCX_WALL);
        }
    }
}
