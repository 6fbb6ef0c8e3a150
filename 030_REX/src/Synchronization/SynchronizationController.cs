/*
 * Reads the formwork model into a ReferenceModel. The constructor wires up per-element
 * synchronizers that share the same error status, CAD object, identity mapper and UnitConverter,
 * builds them in dependency order and sets the unit converter from the job's work units. AddLevels
 * copies reference levels into the model. SynchronizeElements walks each storey's formwork
 * elements, sends each one to the synchronizer for its object type, and adds what comes back, plus
 * the openings of floors and walls. CloseConverter closes the family converter.
 */
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Root;
using REX.ContentGenerator.Converters;
using REX.ModelSynch;
using System;
using System.Collections.Generic;
using System.Drawing;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.REX.Common;
using Main = REX.ModelSynch.SolradexFrm.Main;
using Model = REX.ModelSynch.Model;
using Data = REX.ModelSynch.Data;

namespace Synchronization {
    internal class SynchronizationController {
        readonly Main.SolradexErrorStatus ES;
        /// <summary>
        /// The model that AddLevels and SynchronizeElements append to; the element loaders also
        /// read its LevelArr.
        /// </summary>
        readonly ReferenceModel refModel;

        IRbctDotRcad rcad;
        IRbcxDotService fwService;

        REXFamilyConverter rexFC;

        Identity.Mapping.UniqueIdMapper conSys;
        UnitConverter uU;
        LevelPlanes.LevelPlaneResolver unitSys;
        MaterialManagement.MaterialManager matSys;
        SectionSynchronization.SectionConverter fmSys;
        LevelSync.LevelSynchronizer bimSys;
        Openings.OpeningExporter colSys;
        ColumnSynchronization.ColumnSynchronizer frmSys;
        BeamSynchronization.BeamSynchronizer beamSys;
        FloorSync.Bridge.FloorConverter flrSys;
        WallSynchronization.WallExporter wllSys;

        public SynchronizationController(ref Main.SolradexErrorStatus A_ES, ref CadObjProxy A_Cad, ref ReferenceModel A_RefModel) {
            ES = A_ES;
            refModel = A_RefModel;

            rcad = (IRbctDotRcad)A_Cad.GetRcad();
            fwService = rcad.GetFormworkService();

            rexFC = new REXFamilyConverter();
            // A 4-byte pointer size means a 32-bit process, so the family converter is set to x86
            // database access; otherwise it uses x64.
            if (IntPtr.Size == 4)
                rexFC.Settings.DatabaseAccess = EDBAccess.x86;
            else
                rexFC.Settings.DatabaseAccess = EDBAccess.x64;

            // Init systems
            conSys = new Identity.Mapping.UniqueIdMapper(rcad);
            // Starts with a scale factor of 0. The resolvers and managers built next receive this
            // same converter object before SetWorkUnits sets the real factor.
            uU = new UnitConverter(0.0);
            unitSys = new LevelPlanes.LevelPlaneResolver(rcad, uU);
            matSys = new MaterialManagement.MaterialManager(ES, rcad, rexFC, uU);
            fmSys = new SectionSynchronization.SectionConverter(ES, rcad, rexFC, uU);
            bimSys = new LevelSync.LevelSynchronizer(ES, rcad, conSys, uU, unitSys);


            IRbcxDotJobSettings js = fwService.GetJobSettings();
            string str = js.Units.WorkUnits;

            // Internal lengths are meters, so job units of mm, cm or m give a factor of 0.001,
            // 0.01 or 1. Any other unit string leaves the factor at 0, and ToInternal then yields
            // 0 for every length.
            uU.SetWorkUnits("m", str);
            
            // The opening exporter is built first because the floor and wall converters take it as
            // an argument. The column and beam synchronizers need matSys, fmSys and bimSys, which
            // already exist at this point.
            colSys = new Openings.OpeningExporter(ES, rcad, fwService, conSys, uU, unitSys, fmSys);
            frmSys = new ColumnSynchronization.ColumnSynchronizer(ES, rcad, fwService, conSys, uU, unitSys, matSys, fmSys, bimSys);
            beamSys = new BeamSynchronization.BeamSynchronizer(ES, rcad, fwService, conSys, uU, unitSys, matSys, fmSys, bimSys);
            flrSys = new FloorSync.Bridge.FloorConverter(ES, rcad, fwService, conSys, uU, unitSys, matSys, fmSys, bimSys, colSys);
            wllSys = new WallSynchronization.WallExporter(ES, rcad, fwService, conSys, uU, unitSys, matSys, fmSys, bimSys, colSys);
        }

        /// <summary>
        /// Closes the family converter and always reports true.
        /// </summary>
        public bool CloseConverter() {
            bool bRes = true;

            this.rexFC.Close();

            return bRes;
        }

        
        /// <summary>
        /// Returns true even when individual elements fail, so callers must check the error status
        /// to find problems.
        /// </summary>
        public bool SynchronizeElements(ISynchronizationProgress I_Progress) {
            IRbcxDotBuildingService bService = fwService.GetBuildingService();

            IRbcxDotStoreyService sService = fwService.GetStoreyService();
            IRbcxDotFormworkElementService feService = fwService.GetFormworkElementService();

            List<int> storeys = sService.GetStoreys();

            I_Progress.SetStage(EnumProgressStage.Elements);

            foreach (int curStorey in storeys) {
                List<int> feIdArr = feService.GetStoreyFormworkElements(curStorey, false);
                foreach (int curFeId in feIdArr) {
                    // Progress advances before the try block, so each element is counted once
                    // whether or not its import throws.
                    I_Progress.Step();
                    try {
                        Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ outFEType = feService.GetFormworkElementObjectType(curFeId);
                        switch (outFEType) {
                            //Column
                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_COLUMN: {
                                    Model.RefColumn colRef = frmSys.LoadRefColumn(refModel.LevelArr, curFeId);
                                    if (colRef != null)
                                        refModel.Add((Model.RefFamilyInstance)colRef);
                                }
                                break;
                            //Beam
                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_BEAM: {
                                    Model.RefBeam beamRef = beamSys.ImportBeam(refModel.LevelArr, curFeId);
                                    if (beamRef != null)
                                        refModel.Add((Model.RefFamilyInstance)beamRef);
                                }
                                break;
                            //Slab
                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_SLAB:
                            //Foot
                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_FOOTING: {
                                    Model.RefFloor flrRef = flrSys.ReadFloorFromSolradex(refModel.LevelArr, curFeId, outFEType);
                                    if (flrRef != null) {
                                        refModel.Add(flrRef);

                                        //Opening
                                        foreach (Data.DataOpening curOpening in flrRef.openingsArray) {
                                            // Each opening carried by the floor is added to the
                                            // model after its host floor.
                                            Data.DataOpening opgsData = curOpening;
                                            refModel.Add(opgsData.OpeningRef);
                                        }
                                    }
                                }
                                break;
                            //Wall
                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_WALL: {
                                    Model.RefWall wallRef = wllSys.ImportWall(refModel.LevelArr, curFeId);
                                    if (wallRef != null) {
                                        refModel.Add(wallRef);

                                        //Opening
                                        foreach (Data.DataOpening curOpening in wallRef.openingsArray) {
                                            // Wall openings are added after their host wall, as
                                            // for floors.
                                            Data.DataOpening opgsData = curOpening;
                                            refModel.Add(opgsData.OpeningRef);
                                        }
                                    }
                                }
                                break;

                            // Formwork and cast-unit objects are skipped, and any type not listed
                            // also leaves the switch without effect.
                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_FORMWORK:
                                break;

                            case Autodesk.SOLRADEX.Formwork.Enums.eRBCX_OBJ.OBJ_CASTUNIT:
                                break;
                        }
                    }
                    catch (Exception e) {
                        // A failure in one element is logged, and the loop carries on with the
                        // next element and storey.
                        ES.AddError(e);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Adds every reference level the level synchronizer reports and always returns true.
        /// </summary>
        public bool AddLevels() {
            List<Model.RefLevel> levels = bimSys.GetReferenceLevels();

            foreach (Model.RefLevel curLevel in levels)
                refModel.Add(curLevel);

            return true;
        }
    }
}
