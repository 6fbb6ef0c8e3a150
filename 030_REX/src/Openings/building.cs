/*
 * Translates openings between the SOLRADEX formwork services and REX.ModelSynch RefOpening
 * objects. The constructor fetches the opening, opening-section, editor and contour services from
 * the rbcx service once, and the methods reuse them. CreateOpeningWithDefaults goes the other way:
 * it writes a new opening, with fixed attribute values, tied to an existing section.
 * BuildWallOpening reads a wall-linked opening and places its rectangle in world coordinates,
 * using a frame built from the wall's location curve. BuildSlabOpening reads a slab opening's
 * contour, moves its centre to the origin, rotates it, moves it to the insertion point and turns
 * it into curves.
 */
#pragma warning disable 1591


namespace Openings {
    /// <summary>
    /// Holds the SOLRADEX services plus the unit converter, which scales values to internal units,
    /// and the error status used to record unexpected enum values.
    /// </summary>
    internal class OpeningExporter {
        private readonly  REX.ModelSynch.SolradexFrm.Main.SolradexErrorStatus  errorStatus;
        private readonly  Autodesk.SOLRADEX.Root.IRbctDotRcad  solradexApplication;
        private readonly  Autodesk.SOLRADEX.Formwork.IRbcxDotService  rbcxService;
        private readonly  Identity.Mapping.UniqueIdMapper  idMapper;
        private readonly  UnitConverter  unitConverter;
        private readonly  LevelPlanes.LevelPlaneResolver  levelResolver;
        private readonly  SectionSynchronization.SectionConverter  sectionConverter;
        public readonly   Autodesk.SOLRADEX.Formwork.IRbcxDotOpeningSectionService  OpeningSectionService;
        public readonly   Autodesk.SOLRADEX.Formwork.IRbcxDotOpeningService  OpeningService;
        private readonly  Autodesk.SOLRADEX.Formwork.IRbcxDotDbEditService  editorService;
        private readonly  Autodesk.SOLRADEX.Formwork.IRbcxDotContourService  contourService;
        /// <summary>
        /// The service fields are resolved here, so the rbcx service must already be usable when
        /// the exporter is constructed; the editor service is reached through a second
        /// GetOpeningService call.
        /// </summary>
        public OpeningExporter(
            REX.ModelSynch.SolradexFrm.Main.SolradexErrorStatus  A_ES,
            Autodesk.SOLRADEX.Root.IRbctDotRcad  A_Solradex,
            Autodesk.SOLRADEX.Formwork.IRbcxDotService  A_Rbcx,
            Identity.Mapping.UniqueIdMapper  A_IdU,
            UnitConverter  A_UU,
            LevelPlanes.LevelPlaneResolver  A_LU,
            SectionSynchronization.SectionConverter  A_SU
        )
        {
            errorStatus = A_ES;
            solradexApplication = A_Solradex;
            rbcxService = A_Rbcx;
            OpeningSectionService = rbcxService.GetOpeningSectionService();
            OpeningService = rbcxService.GetOpeningService();
            editorService = rbcxService.GetOpeningService().GetEditorService();
            contourService = rbcxService.GetContourService();
            idMapper = A_IdU;
            unitConverter = A_UU;
            levelResolver = A_LU;
            sectionConverter = A_SU;
        }

        static OpeningExporter() {
        }

        /// <summary>
        /// Creates solradex opening.
        /// </summary>
        /// <param name="openingSectionId">
        /// Opening section id.
        /// </param>
        public int CreateOpeningWithDefaults(int openingSectionId) {
            // flag is ANDed with the result of each setter, so it ends false if any single write
            // fails; the method returns only the value from Create.
            bool flag = true;
            int result = 0;


            // The editor is created for the opening object type in property-editing mode, and
            // every attribute below is written through it.
            Autodesk.SOLRADEX.Formwork.IRbcxDotIDataEditor openingEditor = editorService.CreateIDataEditor(
            Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.RBCX_OBJ_OPENING,
            Autodesk.SOLRADEX.Formwork.Enums.eRBCX_EDITOR.RBCX_EDITOR_PROPERTY);


            result = openingEditor.Create();
            // Open must come before GetData, and every setter must run before Close at the end of
            // the method, because the data object belongs to the open editor.
            openingEditor.Open(true);

            Autodesk.SOLRADEX.Formwork.IRbcxDotData openingData = openingEditor.GetData();


            // Centre foothold means BuildWallOpening later applies no horizontal shift to an
            // opening created here.
            Autodesk.SOLRADEX.Formwork.Enums.Position.HorizontalFoothold nHorizontalPosition =
                Autodesk.SOLRADEX.Formwork.Enums.Position.HorizontalFoothold.HorizontalFootholdCenter;
            flag &= openingData.SetEnumValue(
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_HORIZONTAL_POSITION,
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_TECSTR_VALUE,
                nHorizontalPosition);

            // Location type.
            Autodesk.SOLRADEX.Formwork.Enums.Opening.VertDefMode nLocationDefMode = Autodesk.SOLRADEX.Formwork.Enums.Opening.VertDefMode.StandardMode;

            flag &= openingData.SetEnumValue(
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_VERT_DEF_MODE,
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_TECSTR_VALUE,
                nLocationDefMode);
            // nLocationDefMode is a local constant set to StandardMode just above, so this branch
            // always runs; the else branch, which writes a reference edge and a relative distance,
            // is not reached.
            if (nLocationDefMode == Autodesk.SOLRADEX.Formwork.Enums.Opening.VertDefMode.StandardMode) {
                Autodesk.SOLRADEX.Formwork.Enums.Opening.LocationType nLocationType = Autodesk.SOLRADEX.Formwork.Enums.Opening.LocationType.LocationAbove;

                flag &= openingData.SetEnumValue(
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_LOCATION_TYPE,
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_MATCH_ENUM,
                    nLocationType);

                // The zero distance is written to the location-type attribute through the
                // MATCH_DOUBLE parameter, alongside the enum that was written through MATCH_ENUM.
                double dLocationDistance = 0.0;
                flag &= openingData.SetDoubleValue(
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_LOCATION_TYPE,
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_MATCH_DOUBLE,
                    dLocationDistance);
            } else {
                Autodesk.SOLRADEX.Formwork.Enums.Position.RefEdge refEdge = Autodesk.SOLRADEX.Formwork.Enums.Position.RefEdge.Axis;

                flag &= openingData.SetEnumValue(
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_REF_EDGE,
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_TECSTR_VALUE,
                    refEdge);

                double dRelativeLocationDistance = 0.0;
                flag &= openingData.SetDoubleValue(
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_RELATIVE_LOCATION_DISTANCE,
                    Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_DEFAULT_DMETER,
                    dRelativeLocationDistance);
            }


            // The insertion point is a fixed 2D value of 1000, 1000 in the editor's coordinates;
            // it does not depend on openingSectionId.
            Autodesk.SOLRADEX.Common.RbctDotPoint2d insertionPoint = new Autodesk.SOLRADEX.Common.RbctDotPoint2d(1000.0, 1000.0);
            flag &= openingData.SetPoint2dValue(
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_INSERTPOINT,
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_TECSTR_X,
                insertionPoint);

            // Links the new opening to the given section; the section must already exist for the
            // link to refer to anything.
            flag &= openingData.SetObjectIdValue(
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.RBCX_ATT_OPENING_SECTION_ID,
                Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.RBCX_PAR_MAX,
                openingSectionId);

            openingEditor.Close();


            return result;
        }

        /// <summary>
        /// Read wall opening.
        /// </summary>
        public REX.ModelSynch.Model.RefOpening BuildWallOpening(int openingId, REX.ModelSynch.Data.SynCurve wallLocationCurve, double elevationOffset, REX.ModelSynch.Model.RefLevel baseLevel, REX.ModelSynch.Model.RefLevel topLevel, bool requiresRectangular) {
            // BuildWallOpening returns null in four cases: the opening is not wall-linked, its
            // section is missing, the section is not rectangular when requiresRectangular is set,
            // or the section is not rectangular at all, because only rectangles are built further
            // down.
            Autodesk.SOLRADEX.Formwork.Objects.WallOpening openingObject = OpeningService.GetWallOpening(openingId);
            if (!(openingObject is Autodesk.SOLRADEX.Formwork.Objects.WallOpeningLinkedToWall)) {
                return null;
            }

            Autodesk.SOLRADEX.Formwork.Objects.WallOpeningLinkedToWall openingLinkedObject = (Autodesk.SOLRADEX.Formwork.Objects.WallOpeningLinkedToWall)openingObject;
            Autodesk.SOLRADEX.Formwork.Objects.OpeningSection openingSectionObject = OpeningSectionService.GetOpeningSection(
                openingLinkedObject.idOpeningSectionId);
            if (openingSectionObject == null)
                return null;
            if (requiresRectangular &&
                !(openingSectionObject is Autodesk.SOLRADEX.Formwork.Objects.OpeningSectionRectangular)) {
                return null;
            }

            double horizDispl = 0.0;
            Autodesk.SOLRADEX.Common.RbctDotPoint3d relativePoint = null;
            Autodesk.SOLRADEX.Common.RbctDotPoint3d insertionPoint = new Autodesk.SOLRADEX.Common.RbctDotPoint3d();
            insertionPoint.x = unitConverter.ToInternal(openingLinkedObject.InsertionPoint.x);
            insertionPoint.y = unitConverter.ToInternal(openingLinkedObject.InsertionPoint.y);
            // Only the SOLRADEX values are converted; elevationOffset is added as given, so
            // callers must pass it already in internal units.
            insertionPoint.z = unitConverter.ToInternal(openingLinkedObject.LocationDistance) + elevationOffset;
            // relativePoint starts as a copy of the insertion point and is then moved vertically,
            // while insertionPoint keeps the raw location.
            relativePoint = new Autodesk.SOLRADEX.Common.RbctDotPoint3d(insertionPoint);

            Autodesk.SOLRADEX.Common.RbctDotPoint2d sectionMin = Autodesk.SOLRADEX.Common.RbctDotPoint2d.Zero;
            Autodesk.SOLRADEX.Common.RbctDotPoint2d sectionMax = Autodesk.SOLRADEX.Common.RbctDotPoint2d.Zero;
            // If the extents call fails, width and height stay 0, which cancels both the
            // horizontal and the vertical half-size shifts below.
            bool hasSectionCorners = OpeningSectionService.GetOpeningSectionExtents(
                openingLinkedObject.idOpeningSectionId, ref sectionMin, ref sectionMax);

            double sectionWidth = 0.0;
            if (hasSectionCorners)
                sectionWidth = unitConverter.ToInternal(sectionMax.x - sectionMin.x);

            double sectionHeight = 0.0;
            if (hasSectionCorners)
                sectionHeight = unitConverter.ToInternal(sectionMax.y - sectionMin.y);

            // A right foothold shifts the corners by +width/2 and a left foothold by -width/2;
            // centre leaves them unshifted. Example: an extent width of 1.2 with a right foothold
            // gives horizDispl 0.6.
            if (openingLinkedObject.HorizontalPosition == Autodesk.SOLRADEX.Formwork.Enums.Position.HorizontalFoothold.HorizontalFootholdRight) {
                horizDispl = sectionWidth / 2.0;
            } else if (openingLinkedObject.HorizontalPosition == Autodesk.SOLRADEX.Formwork.Enums.Position.HorizontalFoothold.HorizontalFootholdLeft) {
                horizDispl = -sectionWidth / 2.0;
            } else {
            }
            // With LocationAbove, the origin moves up by half the section height, and with
            // LocationBelow it moves down by half. Example: z of 3.0 and height 2.0 give 4.0 above
            // or 2.0 below. Any other value records an error and leaves z unchanged.
            if (openingLinkedObject.LocationType == Autodesk.SOLRADEX.Formwork.Enums.Opening.LocationType.LocationAbove) {
                relativePoint.z = relativePoint.z + sectionHeight / 2.0;
            } else if (openingLinkedObject.LocationType == Autodesk.SOLRADEX.Formwork.Enums.Opening.LocationType.LocationBelow) {
                relativePoint.z = relativePoint.z - sectionHeight / 2.0;
            } else {
                errorStatus.AddError(REX.ModelSynch.SolradexFrm.Main.SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
            }

            Autodesk.SOLRADEX.Common.RbctDotMatrix3d transform = null;
            // The local u axis runs along the wall from its first to its last point in plan, v is
            // u turned 90 degrees counterclockwise, and w is global Z. Only the end points are
            // used, so a curved wall is treated as its chord.
            Autodesk.SOLRADEX.Common.RbctDotVector3d uaxis_local = new Autodesk.SOLRADEX.Common.RbctDotVector3d(
                wallLocationCurve.LastPoint.x - wallLocationCurve.FirstPoint.x,
                wallLocationCurve.LastPoint.y - wallLocationCurve.FirstPoint.y,
                0.0);
            Autodesk.SOLRADEX.Common.RbctDotVector3d vaxis_local = new Autodesk.SOLRADEX.Common.RbctDotVector3d(
                -(wallLocationCurve.LastPoint.y - wallLocationCurve.FirstPoint.y),
                wallLocationCurve.LastPoint.x - wallLocationCurve.FirstPoint.x,
                0.0);
            Autodesk.SOLRADEX.Common.RbctDotVector3d waxis_local = new Autodesk.SOLRADEX.Common.RbctDotVector3d(0.0, 0.0, 1.0);

            // Normalizing makes the frame orthonormal, so local distances keep their length after
            // AlignCoordinateSystem.
            uaxis_local = uaxis_local.GetNormal();
            vaxis_local = vaxis_local.GetNormal();
            waxis_local = waxis_local.GetNormal();

            // The frame's origin is the shifted relativePoint, so the local corners below are
            // measured from the opening's vertical reference and not from the raw insertion point.
            transform = Autodesk.SOLRADEX.Common.RbctDotMatrix3d.AlignCoordinateSystem(relativePoint,
                uaxis_local, vaxis_local, waxis_local);

            if (openingSectionObject is Autodesk.SOLRADEX.Formwork.Objects.OpeningSectionRectangular) {
                Autodesk.SOLRADEX.Formwork.Objects.OpeningSectionRectangular rectangularOpeningSectionObject =
                    (Autodesk.SOLRADEX.Formwork.Objects.OpeningSectionRectangular)openingSectionObject;

                // The corners lie in the wall plane at local y 0, with x at plus or minus B/2 and
                // z at plus or minus H/2. B and H come from the rectangular section, while the
                // shifts come from the extents. Example: B 1.0, H 2.0 and horizDispl 0.5 give
                // local corners (0, 0, -1) and (1, 0, 1).
                Autodesk.SOLRADEX.Common.RbctDotPoint3d cornerBottomLeft = new Autodesk.SOLRADEX.Common.RbctDotPoint3d(
                    unitConverter.ToInternal(-(double)rectangularOpeningSectionObject.B / 2.0),
                    0.0,
                    unitConverter.ToInternal(-(double)rectangularOpeningSectionObject.H / 2.0));
                cornerBottomLeft.x = cornerBottomLeft.x + horizDispl;
                Autodesk.SOLRADEX.Common.RbctDotPoint3d cornerTopRight = new Autodesk.SOLRADEX.Common.RbctDotPoint3d(
                    unitConverter.ToInternal((double)rectangularOpeningSectionObject.B / 2.0),
                    0.0,
                    unitConverter.ToInternal((double)rectangularOpeningSectionObject.H / 2.0));
                cornerTopRight.x = cornerTopRight.x + horizDispl;

                // TransformPoint maps the local corners through the wall frame into model
                // coordinates.
                Autodesk.SOLRADEX.Common.RbctDotPoint3d newCornerBottomLeft =
                    Formwork.Contours.ContourSync.TransformPoint(transform, cornerBottomLeft);
                Autodesk.SOLRADEX.Common.RbctDotPoint3d newCornerTopRight =
                    Formwork.Contours.ContourSync.TransformPoint(transform, cornerTopRight);

                // Base and top constraints take the levels supplied by the caller; the opening
                // itself does not resolve any level.
                REX.ModelSynch.Model.RefOpening refOpening = new REX.ModelSynch.Model.RefOpening();
                refOpening.IsRectangle = true;
                refOpening.BaseConstraint = new REX.ModelSynch.Data.DataLevel();
                refOpening.BaseConstraint.LevelRef = baseLevel;
                refOpening.TopConstraint = new REX.ModelSynch.Data.DataLevel();
                refOpening.TopConstraint.LevelRef = topLevel;
                    
                // rectangle[0] holds the transformed bottom-left corner and rectangle[1] the
                // top-right corner; both are already in internal units.
                refOpening.rectangle[0] = new REX.Common.Geometry.REXxyz(
                    newCornerBottomLeft.x,
                    newCornerBottomLeft.y,
                    newCornerBottomLeft.z);
                refOpening.rectangle[1] = new REX.Common.Geometry.REXxyz(
                    newCornerTopRight.x,
                    newCornerTopRight.y,
                    newCornerTopRight.z );

                return refOpening;
            }

            return null;
        }

        /// <summary>
        /// Read slab opening.
        /// </summary>
        public REX.ModelSynch.Model.RefOpening BuildSlabOpening(int openingId) {
            // BuildSlabOpening returns null if the opening is missing, if its section body is null
            // or has no items, or if converting the contour to curves fails.
            Autodesk.SOLRADEX.Formwork.Objects.SlabOpening openingObject = OpeningService.GetSlabOpening(openingId);
            if (openingObject == null)
                return null;

            Autodesk.SOLRADEX.Formwork.Geometry.Contour openingContour = OpeningSectionService.GetOpeningSectionBody(
                openingObject.idOpeningSectionId);
            if (openingContour == null)
                return null;
            if (openingContour.Count == 0)
                return null;

            Autodesk.SOLRADEX.Common.RbctDotPoint2d contourMin = Autodesk.SOLRADEX.Common.RbctDotPoint2d.Zero;
            Autodesk.SOLRADEX.Common.RbctDotPoint2d contourMax = Autodesk.SOLRADEX.Common.RbctDotPoint2d.Zero;
            contourService.GetExtents(
                openingContour, ref contourMin, ref contourMax);

            Autodesk.SOLRADEX.Common.RbctDotPoint2d min = contourMin;
            Autodesk.SOLRADEX.Common.RbctDotPoint2d max = contourMax;
            // The centre of the extents box is the point the rotation turns around, not the
            // contour's first vertex.
            Autodesk.SOLRADEX.Common.RbctDotPoint2d center = min.GetMiddlePoint(max);

            // Moving the contour by the negative centre puts the middle of its box at the origin.
            // Example: a box from (0, 0) to (2, 2) has centre (1, 1) and becomes (-1, -1) to (1,
            // 1).
            Autodesk.SOLRADEX.Common.RbctDotMatrix3d dispTransform = Autodesk.SOLRADEX.Common.RbctDotMatrix3d.Displacement(
                -center.ToRbctDotPoint3d.ToRbctDotVector3d);
            Autodesk.SOLRADEX.Formwork.Geometry.Contour coutourInOrigo = contourService.TransformBy(
                openingContour, dispTransform);

            Autodesk.SOLRADEX.Common.RbctDotMatrix3d rotTransform = new Autodesk.SOLRADEX.Common.RbctDotMatrix3d();
            // This is a counterclockwise rotation about Z by Rotation, taken in radians because it
            // is passed straight to Math.Cos and Math.Sin. The other entries keep Z and the
            // homogeneous row unchanged. Example: with Rotation pi/2, the point (1, 0) maps to (0,
            // 1).
            rotTransform[0, 0] = System.Math.Cos(openingObject.Rotation);
            rotTransform[0, 1] = -System.Math.Sin(openingObject.Rotation);
            rotTransform[0, 2] = 0.0;
            rotTransform[0, 3] = 0.0;
            rotTransform[1, 0] = System.Math.Sin(openingObject.Rotation);
            rotTransform[1, 1] = System.Math.Cos(openingObject.Rotation);
            rotTransform[1, 2] = 0.0;
            rotTransform[1, 3] = 0.0;
            rotTransform[2, 0] = 0.0;
            rotTransform[2, 1] = 0.0;
            rotTransform[2, 2] = 1.0;
            rotTransform[2, 3] = 0.0;
            rotTransform[3, 0] = 0.0;
            rotTransform[3, 1] = 0.0;
            rotTransform[3, 2] = 0.0;
            rotTransform[3, 3] = 1.0;

            // The order of centre, rotate, then translate matters. Rotating before centring would
            // turn the contour around the origin and move it away from its place.
            Autodesk.SOLRADEX.Formwork.Geometry.Contour coutourInOrigoAndRotated = contourService.TransformBy(
                coutourInOrigo, rotTransform);

            // The last move puts the rotated centre on the opening's insertion point. Example: an
            // insertion point of (5, 3) moves the centre from (0, 0) to (5, 3).
            Autodesk.SOLRADEX.Common.RbctDotMatrix3d dispTransform2 = Autodesk.SOLRADEX.Common.RbctDotMatrix3d.Displacement(
                openingObject.InsertionPoint.ToRbctDotPoint3d.ToRbctDotVector3d);
            Autodesk.SOLRADEX.Formwork.Geometry.Contour coutourInOrigoAndRotatedAndTranslated = contourService.TransformBy(
                coutourInOrigoAndRotated, dispTransform2);

            REX.ModelSynch.Model.RefOpening refOpening = null;
            refOpening = new REX.ModelSynch.Model.RefOpening();
            // Slab openings are always stored as curve loops, never as the two-corner rectangle.
            refOpening.IsRectangle = false;

            System.Collections.Generic.List<REX.ModelSynch.Data.SynCurve> curveArray = null;
            // No unit conversion is applied in this method before this call, and unitConverter is
            // handed to ContourToCurves together with the transformed contour.
            bool isConverted = Formwork.Contours.ContourSync.ContourToCurves(
                unitConverter, coutourInOrigoAndRotatedAndTranslated, out curveArray);
            if (!isConverted)
                return null;

            refOpening.curveArray.curveArray = curveArray;
            return refOpening;
        }

    }
}
