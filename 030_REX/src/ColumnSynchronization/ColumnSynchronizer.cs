#region Namespaces

using System;
using System.Collections.Generic;

using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Formwork.Enums;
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
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using SectionSynchronization;
using ElementFlags;

#endregion

namespace ColumnSynchronization
{
	/// <summary>
	/// Converts columns between the reference model and the formwork database: a formwork column
	/// stands at a point of its storey, from a base plane (with an offset) up to a top plane (with
	/// an offset), with a profile section, a material and a rotation of the section. Only vertical
	/// columns are held; a slanted reference column is not written.
	/// </summary>
	internal class ColumnSynchronizer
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

		#endregion //

		#region Constructors

		public ColumnSynchronizer(SolradexErrorStatus A_ES,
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
			this.iDbEditSrv = iSolradex.GetFormworkDbEditService();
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
		/// Writes a new formwork column for the reference column. Returns its id, or 0 when the
		/// column cannot be written; the reason is recorded in the error status, except for a
		/// failed section import, which only sets SectionUpdateFailed.
		/// </summary>
		public int CreateSolradexColumn(RefColumn c)
		{
			DataLocationPoint location = c.location as DataLocationPoint;
			if (c.IsSlantedColumn() || location == null)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.SolradexModelDoNotSupportThisKindOfElement);
				return 0;
			}
			if (c.baseLevel.LevelRef == null || c.topLevel.LevelRef == null)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
				return 0;
			}

			// An already resolved profile is reused; otherwise the family section is imported, and
			// a result of 0 means no profile exists to attach.
			int solradexProfNo = 0;
			double offsetY = 0;
			double offsetZ = 0;
			if (c.SectionFT.pi != null)
				solradexProfNo = c.SectionFT.pi.ProfileId;
			else if (c.SectionFT.ft != null)
				solradexProfNo = this.iSectionConverter.ImportFamilySection(c.SectionFT.ft, out offsetY, out offsetZ);
			if (solradexProfNo == 0)
			{
				c.SectionUpdateFailed = true;
				return 0;
			}

			int baseStoreyId, topStoreyId, storeyGroupId;
			double baseOffset, topOffset;
			if (!this.iLevelSynchronizer.TryGetLevelRelation(c.baseLevel.LevelRef, c.topLevel.LevelRef,
			                                                 out baseStoreyId, out baseOffset,
			                                                 out topStoreyId, out topOffset, out storeyGroupId))
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertElementFromRefModelToSolradex);
				return 0;
			}
			// The reference offsets are added to the offsets of the planes found in the drawing.
			double columnBaseOffset = this.iCoordTranslator.FromInternal(c.baseLevel.Offset) + baseOffset;
			double columnTopOffset = this.iCoordTranslator.FromInternal(c.topLevel.Offset) + topOffset;

			int materialProfileNo = this.iMaterialManager.ResolveMaterialId(c.MaterialFT.ft);
			// The section turns with the column's own rotation about its axis.
			double sectRotation = this.iCoordTranslator.PassThroughValue(c.sectRotation + location.Rotation);

			// The storey must be active before the record is created, so that the new column
			// belongs to it.
			this.iLevelSynchronizer.SetActiveStorey(storeyGroupId);
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.OBJ_COLUMN, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
			int solradexObjectId = ide.Create();
			ide.Open(true);
			IRbcxDotData data = ide.GetData();

			bool dataSettingWasSuccessful = true;
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataLevelProfileObject, eRBCX_PAR.Id, storeyGroupId);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_OBJID, baseStoreyId);
			dataSettingWasSuccessful &= data.SetDoubleValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, columnBaseOffset);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_OBJID, topStoreyId);
			dataSettingWasSuccessful &= data.SetDoubleValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, columnTopOffset);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialProfileObject, eRBCX_PAR.Id, solradexProfNo);
			dataSettingWasSuccessful &= data.SetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialObject, eRBCX_PAR.Id, materialProfileNo);
			dataSettingWasSuccessful &= data.SetDoubleValue(eRBCX_ATT.IdSsV2DataMaterialRotation, eRBCX_PAR.Rad, sectRotation);
			dataSettingWasSuccessful &= data.SetLongValue(eRBCX_ATT.IdProperties, eRBCX_PAR.Value, ElementFlagsProvider.GetFlags());

			// The column's position is the start point of its geometry.
			IRbcxDotAttribute geometry = null;
			bool placeComponentSuccessful = data.GetAttribute(eRBCX_ATT.RBCX_ATT_GEOMETRY, ref geometry) && geometry != null;
			if (placeComponentSuccessful)
				placeComponentSuccessful = geometry.SetPoint2dValue(eRBCX_PAR.eRbcxParStartPoint, this.iCoordTranslator.XyzToPoint2d(location.Point));

			if (!dataSettingWasSuccessful)
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlySet);
			ide.Close();
			if (!placeComponentSuccessful)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToConvertGeometryFromRefModelToSolradex);
				return 0;
			}
			return solradexObjectId;
		}

		/// <summary>
		/// Reads a formwork column into a reference column. Returns null when the record cannot be
		/// opened or read, or when its base or top plane is not among the given levels.
		/// </summary>
		public RefColumn LoadRefColumn(List<RefLevel> levels, int solradexColumnObjectId)
		{
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.OBJ_COLUMN, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
			ide.SetId(solradexColumnObjectId);
			if (!ide.Open(false))
				return null;
			IRbcxDotData data = ide.GetData();
			if (data == null)
			{
				ide.Close();
				return null;
			}

			int basePlaneId = 0;
			int topPlaneId = 0;
			double baseOffset = 0;
			double topOffset = 0;
			int sectProfileId = 0;
			int materialProfileId = 0;
			double sectRotation = 0;
			RbctDotPoint2d position = null;

			bool operationSucceeded = true;
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_OBJID, ref basePlaneId);
			operationSucceeded &= data.GetDoubleValue(eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, ref baseOffset);
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_OBJID, ref topPlaneId);
			operationSucceeded &= data.GetDoubleValue(eRBCX_ATT.RBCX_ATT_TOP, eRBCX_PAR.RBCX_PAR_NUM_DOUBLE, ref topOffset);
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialProfileObject, eRBCX_PAR.Id, ref sectProfileId);
			operationSucceeded &= data.GetObjectIdValue(eRBCX_ATT.IdSsV2DataMaterialObject, eRBCX_PAR.Id, ref materialProfileId);
			operationSucceeded &= data.GetDoubleValue(eRBCX_ATT.IdSsV2DataMaterialRotation, eRBCX_PAR.Rad, ref sectRotation);
			IRbcxDotAttribute geometry = null;
			operationSucceeded &= data.GetAttribute(eRBCX_ATT.RBCX_ATT_GEOMETRY, ref geometry);
			if (geometry != null)
				operationSucceeded &= geometry.GetPoint2dValue(eRBCX_PAR.eRbcxParStartPoint, ref position);
			ide.Close();
			if (!operationSucceeded)
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RcIData_ValueImproperlyGet);
			if (position == null)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnableToGetRelevantDataFromSolradex);
				return null;
			}

			RefLevel baseLevel = this.iLevelPlaneResolver.FindLevel(levels, basePlaneId);
			RefLevel topLevel = this.iLevelPlaneResolver.FindLevel(levels, topPlaneId);
			if (baseLevel == null || topLevel == null)
			{
				this.iSolradexErrorStatus.AddError(SolradexErrorStatus.ErrorCodes.RefModelDoNotSupportThisKindOfElement);
				return null;
			}

			RefColumn column = new RefColumn(false);
			DataLocationPoint location = (DataLocationPoint)column.location;
			location.Point = this.iCoordTranslator.Point2dToXyz(position);
			location.Point.z = baseLevel.m_elevation + this.iCoordTranslator.ToInternal(baseOffset);
			column.baseLevel.LevelRef = baseLevel;
			column.baseLevel.Offset = this.iCoordTranslator.ToInternal(baseOffset);
			column.topLevel.LevelRef = topLevel;
			column.topLevel.Offset = this.iCoordTranslator.ToInternal(topOffset);
			column.sectRotation = this.iCoordTranslator.PassThrough(sectRotation);
			column.SectionFT.ft = this.iSectionConverter.LoadFamilySection(sectProfileId, EElementType.Column);
			column.MaterialFT.ft = this.iMaterialManager.CreateFamilyTypeFromMaterial(materialProfileId);
			column.UnId = this.iIdGenerator.GetUniqueIdForElement(solradexColumnObjectId);
			return column;
		}

		public bool UpdateColumnMaterial(RefColumn c)
		{
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.OBJ_COLUMN, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
			return CommonUtil.SetMaterialId(
				this.iSolradexErrorStatus,
				this.iIdGenerator,
				this.iMaterialManager,
				ide,
				c.UnId,
				c.MaterialFT.ft);
		}

		public bool UpdateColumnSection(RefColumn c)
		{
			IRbcxDotIDataEditor ide = this.iDbEditSrv.CreateIDataEditor(eRBCX_OBJ.OBJ_COLUMN, eRBCX_EDITOR.eRBCX_EDITOR_STANDARD);
			int sectionNumber = 0;
			double offsetY = 0;
			double offsetZ = 0;
			if (c.SectionFT.pi != null)
				sectionNumber = c.SectionFT.pi.ProfileId;
			else if (c.SectionFT.ft != null)
				sectionNumber = this.iSectionConverter.ImportFamilySection(c.SectionFT.ft, out offsetY, out offsetZ);
			return CommonUtil.SetSectionId(
				this.iSolradexErrorStatus,
				this.iIdGenerator,
				ide,
				c.UnId,
				sectionNumber);
		}

		/// <summary>
		/// Erases the formwork column mapped to the column's id; returns its id, or 0 when none was
		/// erased.
		/// </summary>
		public int EraseColumn(RefColumn c)
		{
			return CommonUtil.EraseFormworkElement(c.UnId, this.iSolradex, this.iIdGenerator, this.iDbEditSrv, eRBCX_OBJ.OBJ_COLUMN);
		}

		#endregion //
	}
}
