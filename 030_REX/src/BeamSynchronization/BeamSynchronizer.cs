/*
 * Converts beams between reference-model RefBeam objects and beam records in the formwork
 * database, and edits records that already exist. ExportBeam resolves the section, material,
 * storey, offset, rotation and justification, then writes them through a create-mode data editor
 * and erases the new record if its axis cannot be written. ImportBeam reads the same attributes
 * back, picks one of three axis curves by justification and rebuilds a RefBeam placed on a
 * matching level. UpdateBeam and UpdateProfile change only the material or the section of a record
 * found by its unique id. Problems are reported to the shared error status, and the methods return
 * 0, false or null when they fail.
 */
#region Namespaces

using System;
using System.Collections.Generic;

using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Formwork.Enums;
using Autodesk.SOLRADEX.Formwork.Enums.Position;
using Autodesk.SOLRADEX.Root;
using Formwork.Contours;
using Identity.Mapping;
using LevelPlanes;
using LevelSync;
using MaterialManagement;
using REX.ContentGenerator.Families;
using REX.ModelSynch;
using REX.ModelSynch.SolradexFrm.Main;
using REX.ModelSynch.SolradexFrm.Main.Element;
using ElementFlags;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using SectionSynchronization;

#endregion

namespace BeamSynchronization
{
	/// <summary>
	/// Holds the converters and services passed in at construction and never replaces them, so one
	/// instance works against one database and one set of level, material and section mappings.
	/// </summary>
	internal class BeamSynchronizer
	{

		#region Fields - private readonly

		private readonly SolradexErrorStatus iSolradexErrorStatus;
		private readonly IRbctDotRcad iSolradex;
		private readonly IRbcxDotService iRbcx;
		private readonly UniqueIdMapper iIdGenerator;
		private readonly UnitConverter iCoordTranslator;
		private readonly LevelPlaneResolver iLevelPlaneResolver;
		private readonly MaterialManager iMaterialManager;
		private readonly SectionConverter iSectionConverter;
		private readonly LevelSynchronizer iLevelSynchronizer;
		private readonly IRbcxDotDbEditService iDbEditSrv;
		private readonly IRbcxDotBeamService bSrv;

		#endregion //

		#region Constructors

		public BeamSynchronizer(SolradexErrorStatus A_ES,
		                        IRbctDotRcad A_Solradex,
		                        IRbcxDotService A_Rbcx,
		                        UniqueIdMapper A_IdU,
		                        UnitConverter A_UU,
		                        LevelPlaneResolver A_LU,
		                        MaterialManager A_MU,
		                        SectionConverter A_SU,
		                        LevelSynchronizer A_TU)
		{
			this.iSolradexErrorStatus = A_ES;
			this.iSolradex = A_Solradex;
			this.iRbcx = A_Rbcx;
			// The editing service and the beam geometry service are fetched once here from the two
			// service roots, so both roots must be usable when the instance is constructed.
			this.iDbEditSrv = iSolradex.GetFormworkDbEditService();
			this.bSrv = iRbcx.GetBeamService();
			this.iIdGenerator = A_IdU;
			this.iCoordTranslator = A_UU;
			this.iLevelPlaneResolver = A_LU;
			this.iMaterialManager = A_MU;
			this.iSectionConverter = A_SU;
			this.iLevelSynchronizer = A_TU;
		}

		#endregion //

		#region Element editor methods

		/// <summary>
		/// Returns the id of the new beam record, or 0 when the beam cannot be exported; on most
		/// failures it also adds an error code.
		/// </summary>
		public int ExportBeam(RefBeam b)
		{
			int solradexObjectId = 0;
			SynCurve leastSignificantAxis = null;
			double sectRotation = 0;
			double startOffset = 0;
			REXFamilyType_Section sectionFT = null;
			REXFamilyType_Material materialFT = null;
			//
			leastSignificantAxis = b.location.curve; sectRotation = b.sectRotation; startOffset = b.startOffset;
			sectionFT = b.SectionFT.ft; materialFT = b.MaterialFT.ft;
			//
			int vertJust = b.justV.justType;
			double vertJustDist = b.justV.dJust;
			int horzJust = b.justH.justType;
			//
			if (!this.iCoordTranslator.AreEqual(b.startOffset, b.endOffset))
			{
				// Only one level offset is written for the whole beam, so a beam whose start and
				// end offsets differ beyond AreEqual tolerance is reported and yields 0.
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
				return 0;
			}
			int solradexProfNo = 0;
			double nominalCover = 0;
			double wt = 0;
			// A known profile id is used directly; otherwise the section family is imported and
			// its cover and weight outputs are not used here.
			if (b.SectionFT.pi != null)
				solradexProfNo = b.SectionFT.pi.ProfileId;
			else
				solradexProfNo = this.iSectionConverter.ImportFamilySection(sectionFT, out nominalCover, out wt);
			if (solradexProfNo == 0)
			{
				// A zero profile id means the section could not be resolved; the beam is flagged
				// for the caller and no error code is added here.
				b.SectionUpdateFailed = true;
				return 0;
			}
			//
			bool transactionSuccessful = true;
			bool leastSignificantAxisIsUseful = true;
			int beamBaseLevelNo = 0;
			double beamBaseZ = 0;
			int beamAssignedId = 0;
			//
			transactionSuccessful &= this.iLevelSynchronizer.TryGetStoreysForDataLevel(b.baseLevel, leastSignificantAxisIsUseful, out beamBaseLevelNo, out beamBaseZ, out beamAssignedId);
			//
			double actualOffset = this.iCoordTranslator.FromInternal(startOffset) + beamBaseZ;
			int materialProfileNo = this.iMaterialManager.ResolveMaterialId(materialFT);
			double sectRotationInSolradexCoords = this.iCoordTranslator.PassThroughValue(sectRotation);
			// The rotation is truncated to whole degrees and then normalized.
			int sectRotationInSolradexCoordI = ContourSync.NormalizeAngle((int)(sectRotationInSolradexCoords * 180.0 / Math.PI));
			// Rotations from 45 to 315 degrees are not kept. For example, 1.0 rad gives 57
			// degrees, is reported as lossy and written as 0, while 0.5 rad gives 28 degrees and
			// passes unchanged.
			if (sectRotationInSolradexCoordI > 44 && sectRotationInSolradexCoordI < 316)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.LossyConvertionFromRefModelToSolradex);
				sectRotationInSolradexCoords = 0;
			}

			// Values 0 and 2 map directly to the bottom and top edges; 1 and 3 are folded into the
			// offset on the bottom edge, with the rotation zeroed and a lossy warning added.
			RefEdge vertJustE = RefEdge.Bottom;
			if (vertJust == 0)
			{
				vertJustE = RefEdge.Bottom;
			}
			else if (vertJust == 2)
			{
				vertJustE = RefEdge.Top;
			}
			else if (vertJust == 1)
			{
				vertJustE = RefEdge.Bottom;
				string profileName = null;
				double profileTw = 0;
				double profileThickness = 0;
				// Centre justification reads the profile thickness and raises the bottom-edge
				// offset by half of it; a thickness of 40 adds 20.
				this.iSectionConverter.ProfileSectionService.GetProfileNameAndExtents(solradexProfNo, ref profileName, ref profileTw, ref profileThickness);
				actualOffset += profileThickness / 2.0;
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.LossyConvertionFromRefModelToSolradex);
				sectRotationInSolradexCoords = 0;
			}
			else if (vertJust == 3)
			{
				vertJustE = RefEdge.Bottom;
				// A justification by user distance adds the converted distance to the offset
				// instead.
				actualOffset += this.iCoordTranslator.FromInternal(vertJustDist);
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.LossyConvertionFromRefModelToSolradex);
				sectRotationInSolradexCoords = 0;
			}
			else
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
			}

			// Values 0, 1 and 2 map to left, centre and right; the distance from the axis is
			// always written as 0.
			AxisPosition horzJustE = AxisPosition.Left;
			double horzJustDist = 0;
			if (horzJust == 0)
			{
				horzJustE = AxisPosition.Left;
			}
			else if (horzJust == 1)
			{
				horzJustE = AxisPosition.Center;
			}
			else if (horzJust == 2)
			{
				horzJustE = AxisPosition.Right;
			}
			else
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
			}

			if (!transactionSuccessful)
			{
				// A failed storey lookup is only acted on here, after all conversions have run but
				// before anything is written.
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
				return 0;
			}
			bool placeComponentSuccessful = false;

			// The storey is made active before Create.
			this.iLevelSynchronizer.SetActiveStorey(beamAssignedId);
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.solradexIdd_BEAM, eRBCX_EDITOR.solradexIde_Create);
			// Create returns the new object's id, which is also the result on success; Open(true)
			// opens the record for writing.
			solradexObjectId = ide.Create();
			ide.Open(true);
			IRbcxDotData data = ide.GetData();
			// Each setter result is ANDed in, so every attribute is still attempted after one
			// fails, and a single error is added at the end.
			bool dataSettingWasSuccessful = true;

			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataLevelProfileObject, eRBCX_PAR.Id,
			                                                  beamAssignedId);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialLevel, eRBCX_PAR.LevelId,
			                                                  beamBaseLevelNo);
			dataSettingWasSuccessful &= data.SetDoubleValue(eRBCX_ATT.IdSsV2DataMaterialLevel, eRBCX_PAR.Centimeter,
			                                                actualOffset);
			dataSettingWasSuccessful &= data.SetEnumValue(eRBCX_ATT.IdCsV2ItemAxisPosition, eRBCX_PAR.EnumValue,
			                                              horzJustE);
			dataSettingWasSuccessful &= data.SetDoubleValue(eRBCX_ATT.IdCsV2ItemAxisPosition,
			                                                eRBCX_PAR.Centimeter, horzJustDist);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialProfileObject,
			                                                  eRBCX_PAR.Id, solradexProfNo);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialObject,
			                                                  eRBCX_PAR.Id, materialProfileNo);
			dataSettingWasSuccessful &= data.SetDoubleValue(eRBCX_ATT.IdSsV2DataMaterialRotation,
			                                                eRBCX_PAR.Rad, sectRotationInSolradexCoords);
			dataSettingWasSuccessful &= data.SetLongValue(eRBCX_ATT.IdProperties, eRBCX_PAR.Value,
			                                              ElementFlagsProvider.GetFlags());
			// The chain attribute is fetched by reference and filled by WriteCurveEndpoints with
			// the axis endpoints. Its result is tracked separately and decides whether the record
			// survives.
			IRbcxDotAttribute addAsCap = null;
			dataSettingWasSuccessful &= data.GetAttribute(eRBCX_ATT.IdCsV2ItemChainAddEnd, ref addAsCap);
			placeComponentSuccessful = ContourSync.WriteCurveEndpoints(
				this.iCoordTranslator,
				leastSignificantAxis,
				ref addAsCap);

			dataSettingWasSuccessful &= data.SetEnumValue(eRBCX_ATT.IdCsV2ItemAxisPosition2, eRBCX_PAR.Value,
			                                              vertJustE);
			if (!dataSettingWasSuccessful)
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlySet);
			// The editor is closed before the erase below, which finds the record again through
			// its unique id.
			ide.Close();
			if (!placeComponentSuccessful)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromRefModelToSolradex);
				// A failed axis write removes the record just created, so no beam without geometry
				// remains, and the method returns 0.
				CommonUtil.EraseFormworkElement(this.iIdGenerator.GetUniqueIdForElement(solradexObjectId), this.iSolradex, this.iIdGenerator, this.iDbEditSrv, eRBCX_OBJ.solradexIdd_BEAM);
				return 0;
			}
			return solradexObjectId;
		}

		/// <summary>
		/// Returns null when the record cannot be opened or read, is rejected, has an unsupported
		/// axis, or has no matching level in levels.
		/// </summary>
		public RefBeam ImportBeam(List<RefLevel> levels, int solradexBeamObjectId)
		{
			RefBeam beam = null;
			int baseLevId = 0;
			double sectRotation = 0;
			int sectProfileId = 0;
			int materialProfileId = 0;
			double offset = 0;
			RbctGe.ESegment align = RbctGe.ESegment.line;
			AxisPosition horzJust = AxisPosition.Left;
			double horzJustDist = 0;
			int dataSplice = 0;
			RefEdge vertJust = RefEdge.Bottom;

			RbctDotSegment2d pCurveSolradex = null;
			RbctDotSegment2d uCurveSolradex = null;
			RbctDotSegment2d rCurveSolradex = null;

			// Uses the same editor type as export, but points it at an existing id with SetId and
			// opens it with false.
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.solradexIdd_BEAM, eRBCX_EDITOR.solradexIde_Create);
			ide.SetId(solradexBeamObjectId);
			if (!ide.Open(false))
				return null;
			IRbcxDotData data = ide.GetData();
			if(data == null)
			{
				ide.Close();
				return null;
			}
			bool operationSucceeded = true;
			int e_o = 0;
			// Any nonzero header object id rejects the beam as an unsupported kind of element
			// before the other attributes are read.
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.IdHeader, eRBCX_PAR.Id, ref e_o);
			if(e_o != 0)
			{
				ide.Close();
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
				return null;
			}
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialLevel, eRBCX_PAR.LevelId,
			                                            ref baseLevId);
			operationSucceeded &= data.GetDoubleValue(eRBCX_ATT.IdSsV2DataMaterialLevel, eRBCX_PAR.Centimeter,
			                                          ref offset);
			// Enum attributes are read through int locals that are seeded with the current
			// defaults and then cast back.
			int horzJustValue = (int)horzJust;
			operationSucceeded &= data.GetEnumValue(eRBCX_ATT.IdCsV2ItemAxisPosition, eRBCX_PAR.EnumValue,
			                                        ref horzJustValue);
			horzJust = (AxisPosition)horzJustValue;
			operationSucceeded &= data.GetDoubleValue(eRBCX_ATT.IdCsV2ItemAxisPosition, eRBCX_PAR.Centimeter,
			                                          ref horzJustDist);
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialProfileObject, eRBCX_PAR.Id,
			                                            ref sectProfileId);
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialObject, eRBCX_PAR.Id,
			                                            ref materialProfileId);
			operationSucceeded &= data.GetDoubleValue(eRBCX_ATT.IdSsV2DataMaterialRotation, eRBCX_PAR.Rad,
			                                          ref sectRotation);
			operationSucceeded &= data.GetLongValue(eRBCX_ATT.IdProperties, eRBCX_PAR.Value, ref dataSplice);
			int alignValue = 0;
			operationSucceeded &= data.GetEnumValue(eRBCX_ATT.IdCsV2ItemChainAddEnd, eRBCX_PAR.Align, ref alignValue);
			align = (RbctGe.ESegment)alignValue;
			int vertJustValue = (int)vertJust;
			operationSucceeded &= data.GetEnumValue(eRBCX_ATT.IdCsV2ItemAxisPosition2, eRBCX_PAR.Value, ref vertJustValue);
			vertJust = (RefEdge)vertJustValue;
			// Read failures are only reported; the conversion goes on with whatever values were
			// read.
			if (!operationSucceeded)
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlyGet);
			ide.Close();
			// GetBeamAxis returns the u axis and fills the p and r curves through ref. Only u is
			// checked for null here; p and r are used only for right or centre justification
			// below.
			uCurveSolradex = this.bSrv.GetBeamAxis(solradexBeamObjectId, ref pCurveSolradex, ref rCurveSolradex);
			if (uCurveSolradex == null)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToGetRelevantDataFromSolradex);
				return null;	
			}
			// Only straight and arc axes can become a reference-model curve.
			if (align != RbctGe.ESegment.line && align != RbctGe.ESegment.arc)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
				return null;
			}
			//		
			int sectRotationInSolradexCoordI = ContourSync.NormalizeAngle((int)(sectRotation * 180.0 / Math.PI));
			// Import is stricter than export: only about 0, 1 or 359 whole degrees keep their
			// rotation. For example, 0.1 rad truncates to 5 degrees and is zeroed with a lossy
			// warning.
			if (sectRotationInSolradexCoordI > 1 && sectRotationInSolradexCoordI < 359)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.LossyConvertionFromRefModelToSolradex);
				sectRotation = 0;
			}
			REXFamilyType_Section sectionFT = this.iSectionConverter.LoadFamilySection(sectProfileId, EElementType.Beam);
			REXFamilyType_Material materialFT = this.iMaterialManager.CreateFamilyTypeFromMaterial(materialProfileId);
			// The base level must be one of the supplied levels, matched by object handle.
			RefLevel level = this.iLevelPlaneResolver.FindLevel(levels, baseLevId);
			if (level == null)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
				return null;
			}
			//
			double _beamBaseZModel = this.iCoordTranslator.ToInternal(offset);
			double sectRotationInModelCoords = this.iCoordTranslator.PassThrough(sectRotation);

			int sectJustificationEnum = 0;
			SynCurve finalAxisInModelCoords = ContourSync.SegmentToCurve(this.iCoordTranslator, uCurveSolradex);

			horzJustDist = this.iCoordTranslator.ToInternal(horzJustDist);
			int vertJustAsEnum = 0;
			double vertJustModified = 0;
			// Only the bottom and top edges map back, to 0 and 2; export never writes any other
			// edge.
			if (vertJust == RefEdge.Bottom)
			{
				vertJustAsEnum = 0;
			}
			else if (vertJust == RefEdge.Top)
			{
				vertJustAsEnum = 2;
			}
			else
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
			}
			//
			if (horzJust == AxisPosition.Center &&
			    this.iCoordTranslator.AreEqual(horzJustDist, 0))
			{
				// Centre with zero distance takes the r curve and justification 1. Right with zero
				// distance takes the p curve and 2. Anything else, including a nonzero distance,
				// keeps the u axis with 0.
				finalAxisInModelCoords = ContourSync.SegmentToCurve(this.iCoordTranslator, rCurveSolradex);
				sectJustificationEnum = 1;
			}
			else if (horzJust == AxisPosition.Right &&
			         this.iCoordTranslator.AreEqual(horzJustDist, 0))
			{
				finalAxisInModelCoords = ContourSync.SegmentToCurve(this.iCoordTranslator, pCurveSolradex);
				sectJustificationEnum = 2;
			}
			//
			if (finalAxisInModelCoords == null)
			{
				// Set when the chosen segment could not be converted to a curve.
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromSolradexToRefModel);
				return null;
			}
			beam = new RefBeam();
			beam.location.curve = finalAxisInModelCoords;
			// The converted curve is planar, so each end gets the level elevation plus the record
			// offset as its Z.
			beam.location.curve.FirstPoint.z = level.m_elevation + _beamBaseZModel;
			beam.location.curve.LastPoint.z = level.m_elevation + _beamBaseZModel;
			if (beam.location.curve is REX.ModelSynch.Data.SynArc)
			{
				REX.ModelSynch.Data.SynArc synArc = (REX.ModelSynch.Data.SynArc)(beam.location.curve);
				// An arc's midpoint gets the same Z, so all three defining points lie in one
				// horizontal plane.
				synArc.MidPoint.z = level.m_elevation + _beamBaseZModel;
			}
			beam.sectRotation = sectRotationInModelCoords;
			beam.baseLevel.LevelRef = level;
			beam.startOffset = beam.endOffset = _beamBaseZModel; // its ends above its level, where ExportBeam (and the other hosts) take a beam's height
			beam.SectionFT.ft = sectionFT;
			beam.MaterialFT.ft = materialFT;
			beam.justV.justType = vertJustAsEnum;
			beam.justV.dJust = vertJustModified;	
			beam.justH.justType = sectJustificationEnum;		
			// The unique id is derived from the record id, which lets later updates and erases
			// find this record.
			beam.UnId = this.iIdGenerator.GetUniqueIdForElement(solradexBeamObjectId);
			return beam;
		}

		/// <summary>
		/// Writes only the material of the existing record named by the beam's unique id, through a
		/// fresh editor, and returns the result of SetMaterialId.
		/// </summary>
		public bool UpdateBeam(RefBeam b)
		{
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.solradexIdd_BEAM, eRBCX_EDITOR.solradexIde_Create);
			UniqueId unId = b.UnId;
			REXFamilyType_Material materialFT = b.MaterialFT.ft;

			return CommonUtil.SetMaterialId(
				this.iSolradexErrorStatus,
				this.iIdGenerator,
				this.iMaterialManager,
				ide,
				unId,
				materialFT);
		}

		/// <summary>
		/// Resolves the profile id the same way as ExportBeam and writes it as the record's
		/// section, returning the result of SetSectionId.
		/// </summary>
		public bool UpdateProfile(RefBeam b)
		{
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.solradexIdd_BEAM, eRBCX_EDITOR.solradexIde_Create);
			UniqueId unId = b.UnId;

			int sectionNumber = 0;
			double isKnownToExist = 0;
			double sectionpT = 0;
			if (b.SectionFT.pi != null)
				sectionNumber = b.SectionFT.pi.ProfileId;
			else
				sectionNumber = this.iSectionConverter.ImportFamilySection(b.SectionFT.ft, out isKnownToExist, out sectionpT);
			return CommonUtil.SetSectionId(
				this.iSolradexErrorStatus,
				this.iIdGenerator,
				ide,
				unId,
				sectionNumber);
		}

		/// <summary>
		/// Passes the beam's unique id to EraseFormworkElement for beam records and returns the int
		/// it gives back.
		/// </summary>
		public int GetSolradexId(RefBeam b)
		{
			return CommonUtil.EraseFormworkElement(b.UnId, this.iSolradex, this.iIdGenerator, this.iDbEditSrv, eRBCX_OBJ.solradexIdd_BEAM);
		}

		#endregion //
	}
}
