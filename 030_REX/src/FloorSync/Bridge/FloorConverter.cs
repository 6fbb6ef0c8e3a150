/*
 * Converts floor and foundation slabs between the reference model's RefFloor and formwork slab
 * records, in both directions. CreateFloorElement checks that the floor is flat and single-piece,
 * then resolves its level, material and structural-layer thickness through the injected
 * converters. It writes them into a new slab or foundation record through a data editor and
 * finally adds each hole as an opening through ToSolradexHole. ReadFloorFromSolradex opens an
 * existing record, reads the same attributes plus the ids of its hosted openings, and rebuilds a
 * RefFloor with one structural layer, an outer contour and its openings. UpdateFloorLayer pushes
 * only the structural material, and FindFloorElementId delegates to CommonUtil; every method
 * reports problems by adding codes to the shared error status.
 */
using System;
using System.Collections.Generic;
using REX.ModelSynch;
using REX.ModelSynch.Model;
using REX.ModelSynch.Data;
using REX.ContentGenerator.Families;
using REX.ModelSynch.SolradexFrm.Main.Element;
using Identity.Mapping;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Formwork.Objects;
using Autodesk.SOLRADEX.Formwork.Enums;
using Position = Autodesk.SOLRADEX.Formwork.Enums.Position;
using Autodesk.SOLRADEX.Formwork.Geometry;
using Autodesk.SOLRADEX.Common;
using REX.ModelSynch.SolradexFrm.Main;
using MaterialManagement;
using SectionSynchronization;
using LevelSync;
using Openings;
using Formwork.Contours;

namespace FloorSync.Bridge
{
    /// <summary>
    /// Keeps no state besides services; every field is assigned once in the constructor and then
    /// only read.
    /// </summary>
    internal class FloorConverter
    {
        /// <summary>
        /// Shared error sink: methods add a code here and then return 0, null or false, or carry
        /// on, depending on the step.
        /// </summary>
        private readonly SolradexErrorStatus _errorStatus;
        private readonly IRbctDotRcad _rbctRcad;
        private readonly IRbcxDotService _rbcxService;
        private readonly UniqueIdMapper _uniqueId;
        private readonly UnitConverter _unitConvetor;
        private readonly LevelPlanes.LevelPlaneResolver _levelResolver;
        private readonly MaterialManager _convertMaterial;
        private readonly SectionConverter _convertSection;
        private readonly LevelSynchronizer _convertLevl;
        private readonly OpeningExporter _convertOpeninig;
        private readonly IRbcxDotDbEditService _dbEditService;
        private readonly IRbcxDotSlabService _slabService;
        private readonly IRbcxDotContourService _contourService;

        public FloorConverter(SolradexErrorStatus A_ES, IRbctDotRcad A_Solradex, IRbcxDotService A_Rbcx, UniqueIdMapper A_IdU,
            UnitConverter A_UU, LevelPlanes.LevelPlaneResolver A_LU, MaterialManager A_MU,
            SectionConverter A_SU, LevelSynchronizer A_TU, OpeningExporter A_OU)
        {
            _errorStatus = A_ES;
            _rbctRcad = A_Solradex;
            _rbcxService = A_Rbcx;
            // The edit service comes from the first root, while the slab and contour services come
            // from the second; all three are fetched once here.
            _dbEditService = _rbctRcad.GetFormworkDbEditService();
            _slabService = _rbcxService.GetSlabService();
            _contourService = _rbcxService.GetContourService();

            _uniqueId = A_IdU;
            _unitConvetor = A_UU;
            _levelResolver = A_LU;
            _convertMaterial = A_MU;
            _convertSection = A_SU;
            _convertLevl = A_TU;
            _convertOpeninig = A_OU;
        }

        /// <summary>
        /// Returns the id of the new slab or foundation, or 0 when the floor is rejected before a
        /// record exists. Once the record has been created, failed value writes only add errors and
        /// the id is still returned.
        /// </summary>
        public int CreateFloorElement(RefFloor A_Surface)
        {
            int solradexSurfaceId = 0;
            // Only non-sloped floors made of exactly one solid are accepted; a sloped floor, or
            // one with zero or several solids, is rejected before any record is created.
            if (A_Surface.IsSlope() || (A_Surface.analyticalModel.singleFloorArrayList.Count != 1))
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.SolradexModelDoNotSupportThisKindOfElement);
                return 0;
            }

            bool bTemp = false;

            //! Get the level and offset:
            RefLevel levelBase = A_Surface.baseLevel.LevelRef;
            double offsetBase = A_Surface.baseLevel.Offset;

            //! Get the contour:
            List<REX.ModelSynch.Data.SynCurve> lstCurveContour = A_Surface.analyticalModel.singleFloorArrayList[0].curveArray.curveArray;

            //! Get structrural layer:
            double layerThicknessRef; 
            REXFamilyType_Material layerMaterialRef; 
            double layerOffsetRef;
            double layerFunction;

            // Thickness, material and offset of the structural layer drive the width, material and
            // elevation written below; without a structural layer nothing is created.
            bTemp = A_Surface.floorType.layerArr.GetStructuralLayer(out layerThicknessRef, out layerMaterialRef, out layerOffsetRef, out layerFunction);

            if (!bTemp)
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.SolradexModelDoNotSupportThisKindOfElement);
                return 0;
            }

            //! Convert the surface params
            bool bRes = true;


            //! Convert the level:
            int solradexLevelID;
            double solradexLevelOffset;
            int solradexRefIdLevel;

            // bInvRef is true for every usage except Foundation.
            bool bInvRef = true;
            if (A_Surface.structuralUsage == RefFloor.StructuralUsage.Foundation)
                bInvRef = false;
            // Of the three outputs, solradexLevelID goes into the elevation attribute,
            // solradexLevelOffset is added to the elevation offset, and solradexRefIdLevel becomes
            // both the slab level attribute and the active storey.
            bRes &= _convertLevl.TryGetStoreysForDataLevel(A_Surface.baseLevel, bInvRef, out solradexLevelID, out solradexLevelOffset, out solradexRefIdLevel);
            // Elevation offset is the floor's base offset converted out of internal units plus the
            // level offset, e.g. 0.20 + 0.50 = 0.70 before the layer offset below is applied.
            double solradexElevOffset = _unitConvetor.FromInternal(offsetBase) + solradexLevelOffset;

            //! Convert the structural material:
            int solradexMaterialId = _convertMaterial.ResolveMaterialId(layerMaterialRef);

            //! Layer thickness:
            int instWidthId = _rbctRcad.GetFormworkService().GetWidthService().AddWidth(_unitConvetor.FromInternal(layerThicknessRef));

            //! Layer offset - (is not supported).
            double solradexLayerOffset = 0.0;
            // Reference edge and face are fixed to the bottom edge and the center plane, matching
            // the zero layer offset written below.
            Position.RefEdge solradexEdge = Position.RefEdge.eDown;
            Position.EdgeFace solradexFace = Position.EdgeFace.eCenter_Plane;

            // The edge is always eDown here, so the structural layer offset is always subtracted,
            // e.g. 0.70 - 0.05 = 0.65.
            if (solradexEdge == Position.RefEdge.eDown)
            {
                solradexElevOffset -= _unitConvetor.FromInternal(layerOffsetRef);
            }

            // A level conversion failure stops the method before the record is created, although
            // the width entry above has already been added.
            if (!bRes)
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
                return 0;
            }

            // Switches the active storey to the level-info id before the new record is created.
            _convertLevl.SetActiveStorey(solradexRefIdLevel);

            IRbcxDotIDataEditor dataEditor;
            if (A_Surface.structuralUsage == RefFloor.StructuralUsage.Foundation)
                dataEditor = _dbEditService.CreateIDataEditor(eRBCX_OBJ.eRBCX_OBJ_FOUNDATION, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
            else
                dataEditor = _dbEditService.CreateIDataEditor(eRBCX_OBJ.eRBCX_OBJ_SLAB, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);

            //! Create proper element:
            solradexSurfaceId = dataEditor.Create();
            // Opened with true here, whereas ReadFloorFromSolradex opens existing records with
            // false.
            dataEditor.Open(true);
            IRbcxDotData dataSet = dataEditor.GetData();

            // bRes is reset so failures from here on report only RcIData_ValueImproperlySet; the
            // level result was already checked.
            bRes = true;

            //! Set parameters:
            bRes &= dataSet.SetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_LEVELID, eRBCX_PAR.eRBCX_PAR_SLAB_LEVELID__FORMWORKLEVELINFO_IDLEVELID, solradexRefIdLevel);
            // Width and material are stored as ids of entries held elsewhere, not as raw values.
            bRes &= dataSet.SetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_WIDTHID, eRBCX_PAR.eRBCX_PAR_SLAB_WIDTHID__PLANARWIDTH_IDWIDTH, instWidthId);
            bRes &= dataSet.SetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_MATERIALID, eRBCX_PAR.eRBCX_PAR_SLAB_MATERIALID__PLANARMATERIAL_IDMATERIAL, solradexMaterialId);

            bRes &= dataSet.SetDoubleValue(eRBCX_ATT.eRBCX_ATT_SLAB_CONTOUR_OFFSET_OFFSET, eRBCX_PAR.eRBCX_PAR_SLAB_CONTOUR_OFFSET_OFFSET__DOUBLE, solradexLayerOffset); 
            bRes &= dataSet.SetEnumValue(eRBCX_ATT.eRBCX_ATT_SLAB_CONTOUR_OFFSET_REFEDGE, eRBCX_PAR.eRBCX_PAR_SLAB_CONTOUR_OFFSET_REFEDGE__IOBJREFEDGEOPTIONS_ENUM, solradexEdge);

            // The elevation attribute takes two parameters: the storey id and the combined offset
            // computed above.
            bRes &= dataSet.SetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_ELEVATION, eRBCX_PAR.eRBCX_PAR_SLAB_ELEVATION__FORMWORKELEVATION_IDLEVEL, solradexLevelID);
            bRes &= dataSet.SetDoubleValue(eRBCX_ATT.eRBCX_ATT_SLAB_ELEVATION, eRBCX_PAR.eRBCX_PAR_SLAB_ELEVATION__FORMWORKELEVATION_OFFSET, solradexElevOffset);

            //! Slab structures:
            IRbcxDotData dataSlabSructure = null;
            // Fetches the nested layer-structure data and writes the outer contour into it; the
            // geometry result is kept in bTemp so that it raises its own error code.
            bRes &= dataSet.GetDataPointerValue(eRBCX_ATT.eRBCX_ATT_SLAB_LAYERS_STRUCTURE, eRBCX_PAR.eRBCX_PAR_SLAB_LAYERS_STRUCTURE__FORMWORKLAYERSTRUCTURE_DISPOSITION, ref dataSlabSructure);
            bTemp = ContourSync.WriteCurveAttributes(_unitConvetor, lstCurveContour, ref dataSlabSructure);
            bRes &= dataSet.SetEnumValue(eRBCX_ATT.eRBCX_ATT_SLAB_FACE, eRBCX_PAR.eRBCX_PAR_SLAB_FACE__ENUM, solradexFace);

            // Slab type value comes from ElementFlagsProvider and depends on the same usage test
            // that chose the editor.
            if (A_Surface.structuralUsage == RefFloor.StructuralUsage.Foundation)
                bRes &= dataSet.SetLongValue(eRBCX_ATT.eRBCX_ATT_SLAB_TYPE, eRBCX_PAR.eRBCX_PAR_SLAB_TYPE__FORMWORKSLABTYPE_ENUM, ElementFlags.ElementFlagsProvider.GetFoundationType());
            else
                bRes &= dataSet.SetLongValue(eRBCX_ATT.eRBCX_ATT_SLAB_TYPE, eRBCX_PAR.eRBCX_PAR_SLAB_TYPE__FORMWORKSLABTYPE_ENUM, ElementFlags.ElementFlagsProvider.GetSlabType());

            // Errors are only logged here; the record stays created and its id is still returned.
            if (!bRes)
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlySet);

            if (!bTemp)
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromRefModelToSolradex);

            // Closed before the holes are added; openings are created through separate services
            // and refer to the slab only by its id.
            dataEditor.Close();

            //! Convert holes:
            foreach (DataCurveArray holeCC in A_Surface.analyticalModel.singleFloorArrayList[0].holesCurveArrayList)
            {
                List<REX.ModelSynch.Data.SynCurve> lstCurveContour2 = holeCC.curveArray;
                // The returned opening id is not checked, so a hole whose extents cannot be found
                // (id 0) is dropped without an error.
                int openingId = ToSolradexHole(solradexSurfaceId, lstCurveContour2);
            }

            return solradexSurfaceId;
        }

        /// <summary>
        /// Converts one hole's curves to a contour, registers it as an arbitrary opening section,
        /// and places a slab opening at the center of the contour's bounding box with zero
        /// rotation. Returns the opening id, or 0 when the extents cannot be computed.
        /// </summary>
        private int ToSolradexHole(int A_SolradexFmElementId, List<REX.ModelSynch.Data.SynCurve> A_DataCurveArray)
        {
            List<REX.ModelSynch.Data.SynCurve> lstCurve3 = A_DataCurveArray;

            Contour solradexContour;
            // The conversion result is not checked; only GetExtents below decides whether the hole
            // is created.
            ContourSync.CurvesToContour(_unitConvetor, 'Z', lstCurve3, out solradexContour);

            //! Get Rectangle:
            RbctDotPoint2d minPoint = default(RbctDotPoint2d);
            RbctDotPoint2d maxPoint = default(RbctDotPoint2d);
            bool bExtens = _contourService.GetExtents(solradexContour, ref minPoint, ref maxPoint);

            // Without extents nothing is registered, neither section nor opening.
            if (!bExtens)
                return 0;

            //! Create contour and section:
            OpeningSection.eOpeningSectionType openingType = OpeningSection.eOpeningSectionType.eOpeningSectionType_Arbitrary;
            OpeningSectionArbitrary formOpeningSecion = new OpeningSectionArbitrary(openingType)
            {
                Name = null,
                Contour = solradexContour
            };

            // The opening refers to this section by the returned id.
            int contourID = _convertOpeninig.OpeningSectionService.AddOpeningSection(formOpeningSecion);

            //! Create slab opening:
            RbctDotPoint2d insertionPt = minPoint.GetMiddlePoint(maxPoint);
            SlabOpening sopening = new SlabOpening(contourID);
            // Insertion point is the bounding-box center, e.g. min (0,0) and max (2,1) give
            // (1,0.5).
            sopening.InsertionPoint = insertionPt;
            sopening.Rotation = 0.0;
            // Links the opening to its host slab.
            sopening.idSlabId = A_SolradexFmElementId;
            int solradexOpeningId = _convertOpeninig.OpeningService.AddSlabOpening(sopening);

            return solradexOpeningId;
        }

        /// <summary>
        /// Reads record A_Id of type A_TypeRbcx into a new RefFloor. Returns null if the record
        /// cannot be opened or has no data, has a host, has no contour, uses a non-zero layer
        /// offset or a non-center face, or its level or contour cannot be converted. Failed
        /// attribute reads are only logged and their defaults are used.
        /// </summary>
        public RefFloor ReadFloorFromSolradex(List<RefLevel> A_LstLevel, int A_Id, eRBCX_OBJ A_TypeRbcx)
        {
            RefFloor refSurface = null;

            int idLevel = 0;
            double idOffset = 0;
            int idMaterial = 0;
            int idWidth = 0;
            int idLevelInfo = 0;

            // Defaults match what CreateFloorElement writes, so they stand in for any value that
            // is not read.
            double layerOffset = 0.0;//! Offsets are not supported!
            Position.RefEdge edge = Position.RefEdge.eDown;
            Position.EdgeFace edgeFace = Position.EdgeFace.eCenter_Plane;

            int shape = 0;
            int slabType = 0;

            Contour cont = null;

            List<int> lstOpeningId = new List<int>();

            IRbcxDotIDataEditor idataEditor = _dbEditService.CreateIDataEditor(A_TypeRbcx, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
            idataEditor.SetId(A_Id);
            // Opened with false for reading; on failure there is nothing to close.
            if (!idataEditor.Open(false))
                return null;

            IRbcxDotData data = idataEditor.GetData();
            // The editor is closed before every early return once it is open.
            if (data == null)
            {
                idataEditor.Close();
                return null;
            }

            bool bRes = true;

            //! Get:
            int idHostId = 0;
            bRes &= data.GetObjectIdValue(eRBCX_ATT.eRBCX_ATT_OBJECT_HOST, eRBCX_PAR.eRBCX_PAR_OBJECT_HOST__OBJECT_IDOBJECT, ref idHostId);
            // Elements that have a host object are rejected.
            if (idHostId != 0)
            {
                idataEditor.Close();
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                return null;
            }

            bRes &= data.GetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_LEVELID, eRBCX_PAR.eRBCX_PAR_SLAB_LEVELID__FORMWORKLEVELINFO_IDLEVELID, ref idLevelInfo);
            bRes &= data.GetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_WIDTHID, eRBCX_PAR.eRBCX_PAR_SLAB_WIDTHID__PLANARWIDTH_IDWIDTH, ref idWidth);
            bRes &= data.GetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_MATERIALID, eRBCX_PAR.eRBCX_PAR_SLAB_MATERIALID__PLANARMATERIAL_IDMATERIAL, ref idMaterial);

            bRes &= data.GetDoubleValue(eRBCX_ATT.eRBCX_ATT_SLAB_CONTOUR_OFFSET_OFFSET, eRBCX_PAR.eRBCX_PAR_SLAB_CONTOUR_OFFSET_OFFSET__DOUBLE, ref layerOffset);
            // shape is reused as the integer buffer for enum reads and is seeded with the current
            // default before each read.
            shape = (int)edge;
            bRes &= data.GetEnumValue(eRBCX_ATT.eRBCX_ATT_SLAB_CONTOUR_OFFSET_REFEDGE, eRBCX_PAR.eRBCX_PAR_SLAB_CONTOUR_OFFSET_REFEDGE__IOBJREFEDGEOPTIONS_ENUM, ref shape);
            edge = (Position.RefEdge)shape;

            bRes &= data.GetObjectIdValue(eRBCX_ATT.eRBCX_ATT_SLAB_ELEVATION, eRBCX_PAR.eRBCX_PAR_SLAB_ELEVATION__FORMWORKELEVATION_IDLEVEL, ref idLevel);
            bRes &= data.GetDoubleValue(eRBCX_ATT.eRBCX_ATT_SLAB_ELEVATION, eRBCX_PAR.eRBCX_PAR_SLAB_ELEVATION__FORMWORKELEVATION_OFFSET, ref idOffset);

            shape = (int)edgeFace;
            bRes &= data.GetEnumValue(eRBCX_ATT.eRBCX_ATT_SLAB_FACE, eRBCX_PAR.eRBCX_PAR_SLAB_FACE__ENUM, ref shape);
            edgeFace = (Position.EdgeFace)shape;

            bRes &= data.GetLongValue(eRBCX_ATT.eRBCX_ATT_SLAB_TYPE, eRBCX_PAR.eRBCX_PAR_SLAB_TYPE__FORMWORKSLABTYPE_ENUM, ref slabType);

            //! Get additional parameters and objects:
            int numOnbjects = 0;
            // Hosting conditions list the hosted objects: the count is read first, then each
            // entry's object id is collected as an opening id.
            bRes &= data.GetAttributeNumber(eRBCX_ATT.eRBCX_ATT_OBJECT_HOSTING_CONDITIONS, ref numOnbjects);

            for (int i = 0; i < numOnbjects; i++)
            {
                IRbcxDotAttribute idAttribute = data.GetAttribute(eRBCX_ATT.eRBCX_ATT_OBJECT_HOSTING_CONDITIONS, i);

                // A missing attribute or a failed id read marks bRes false but the loop continues
                // with the next entry.
                if (idAttribute == null)
                    bRes = false;

                else
                {
                    int idObjectTemp = 0;
                    bool bTemp = idAttribute.GetObjectIdValue(eRBCX_PAR.eRBCX_PAR_OBJECT_HOSTING_CONDITIONS__IELEMENTHOSTINGCONDITION_IDOBJECT, ref idObjectTemp, -1);

                    if (bTemp)
                        lstOpeningId.Add(idObjectTemp);
                    else
                        bRes = false;
                }
            }

            //! Get geometry:
            if (!bRes)
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlyGet);

            // Closed before the contour is fetched; the slab service reads it by id, not through
            // this editor.
            idataEditor.Close();

            cont = _slabService.GetSlabContour(A_Id);
            // Degenerate segments are removed in place, so the null check below runs on the
            // cleaned contour.
            ContourSync.RemoveDegenerateSegments(cont, out cont);
            bool bRes2 = true;

            if (cont == null)
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToGetRelevantDataFromSolradex);
                return null;
            }

            // Only a zero layer offset and the center-plane face can be mapped back, the same
            // values CreateFloorElement writes.
            if ((layerOffset != 0.0) || (edgeFace != Position.EdgeFace.eCenter_Plane))
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                return null;
            }

            // The level is found from the elevation storey id, not from the level-info id.
            RefLevel solradexRefLevel = _levelResolver.FindLevel(A_LstLevel, idLevel);
            if (solradexRefLevel == null)
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
                return null;
            }

            double unitOffsetBase = _unitConvetor.ToInternal(idOffset);
            REXFamilyType_Material refMaterial = _convertMaterial.CreateFamilyTypeFromMaterial(idMaterial);

            // 0.1 stays the thickness if GetThicknessOfWidth does not overwrite it; its return
            // value is ignored.
            double refWidth = 0.1;
            _rbctRcad.GetFormworkService().GetWidthService().GetThicknessOfWidth(idWidth, ref refWidth);
            double refThickness = _unitConvetor.ToInternal(refWidth);

            DataCurveArray curveOuterRef = new DataCurveArray();
            List<REX.ModelSynch.Data.SynCurve> lstData;
            bRes2 &= ContourSync.ContourToCurves(_unitConvetor, cont, out lstData);
            curveOuterRef.curveArray = lstData;
            // Segments are closed before the conversion result is checked.
            curveOuterRef.CloseSegments();

            if (!bRes2)
            {
                _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromSolradexToRefModel);
                return null;
            }

            //! Get offsets:
            if (edge != Position.RefEdge.eDown)
            {
                if (edge == Position.RefEdge.eUp)
                    unitOffsetBase += refThickness;
                else
                    _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
            }

            refSurface = new RefFloor();

            // Usage and the foundation flag follow the object type that was read.
            if (A_TypeRbcx == eRBCX_OBJ.eRBCX_OBJ_FOUNDATION)
            {
                refSurface.structuralUsage = RefFloor.StructuralUsage.Foundation;
                refSurface.floorType.IsFundation = true;
            }
            else
            {
                refSurface.structuralUsage = RefFloor.StructuralUsage.Floor;
                refSurface.floorType.IsFundation = false;
            }
            
            refSurface.baseLevel.LevelRef = solradexRefLevel;
            refSurface.baseLevel.Offset = unitOffsetBase;

            // A single layer is built from the thickness and material; any other layers are not
            // carried back.
            DataLayer layer1 = new DataLayer(refThickness, true);
            layer1.MaterialFT.ft = refMaterial;

            refSurface.floorType.layerArr.AddLayer(layer1);
            // Type name is the thickness with three decimals, e.g. 0.25 gives "0.250", so floors
            // of equal thickness share a name.
            refSurface.floorType.name = String.Format("{0:0.000}", refThickness);

            //! Set contour:
            DataCurveArray curveOuter = new DataCurveArray();
            curveOuter = curveOuterRef;

            // The one solid carries the converted outer contour; holes are added as openings, not
            // as hole curves.
            SingleSolid solid1 = new SingleSolid();
            solid1.curveArray = curveOuter;

            refSurface.analyticalModel.singleFloorArrayList.Add(solid1);

            //! Add holes:
            foreach (int openingId in lstOpeningId)
            {
                // Each hosted id is rebuilt as an opening; failures are logged and the floor is
                // still returned without it.
                RefOpening hostOpening = _convertOpeninig.BuildSlabOpening(openingId);

                if (hostOpening != null)
                {
                   DataOpening dataOpen = new DataOpening();
                   dataOpen.OpeningRef = hostOpening;
                   refSurface.openingsArray.Add(dataOpen);

                }
                else
                {
                    _errorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement); 
                }
            }

            // Unique id is derived from the element's handle.
            refSurface.UnId = _uniqueId.GetUniqueIdForElement(A_Id);

            return refSurface;
        }

        /// <summary>
        /// Updates only the structural material of an existing slab or foundation. Returns false
        /// when there is no structural layer or it has no material; otherwise returns the result of
        /// CommonUtil.SetMaterialId for the floor's unique id.
        /// </summary>
        public bool UpdateFloorLayer(RefFloor A_Surface)
        {
            IRbcxDotIDataEditor solradexDataEditor;

            if (A_Surface.structuralUsage == RefFloor.StructuralUsage.Foundation)
                solradexDataEditor = _dbEditService.CreateIDataEditor(eRBCX_OBJ.eRBCX_OBJ_FOUNDATION, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
            else
                solradexDataEditor = _dbEditService.CreateIDataEditor(eRBCX_OBJ.eRBCX_OBJ_SLAB, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);

            UniqueId surfaceUID = A_Surface.UnId;

            //! Get structrural layer:
            double thicknessStructLayer;
            REXFamilyType_Material materialStructLayer;
            double offsetStructLayer;
            double layerFunction;

            if (!A_Surface.floorType.layerArr.GetStructuralLayer(out thicknessStructLayer, out materialStructLayer, out offsetStructLayer, out layerFunction) || (materialStructLayer == null))
                return false;

            return CommonUtil.SetMaterialId(_errorStatus, _uniqueId, _convertMaterial, solradexDataEditor, surfaceUID, materialStructLayer);
        }

        /// <summary>
        /// Returns whatever CommonUtil.EraseFormworkElement returns for the floor's unique id,
        /// using the foundation object type for foundations and the slab type for all other usages.
        /// </summary>
        public int FindFloorElementId(RefFloor A_Surface)
        {
            //! Determine the kind of floor:
            if (A_Surface.structuralUsage == RefFloor.StructuralUsage.Foundation)
                return CommonUtil.EraseFormworkElement(A_Surface.UnId, _rbctRcad, _uniqueId, _dbEditService, eRBCX_OBJ.eRBCX_OBJ_FOUNDATION);
            else
                return CommonUtil.EraseFormworkElement(A_Surface.UnId, _rbctRcad, _uniqueId, _dbEditService, eRBCX_OBJ.eRBCX_OBJ_SLAB);
        }
    }
}
