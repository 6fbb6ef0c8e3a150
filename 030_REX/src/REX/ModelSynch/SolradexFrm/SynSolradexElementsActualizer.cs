/*
 * Pushes the changes recorded in a ReferenceModel into the Solradex formwork model, one kind of
 * element at a time. The constructor only captures the error status, the CAD proxies, the formwork
 * service and a family converter. InitializeThisClass then builds the shared helpers (id mapper,
 * unit converter, level planes, material, section and level managers) and hands them to the
 * opening, column, beam, floor and wall synchronizers. Callers run Start, InitializeThisClass, the
 * level update, the delete pass, the create/update pass, Finish and MyDispose in that order, as
 * UpdateRefModel does. Per-element failures are caught, logged into the shared SolradexErrorStatus
 * and recorded as flags on the reference element, so one bad element does not stop the rest.
 */
using System;
using System.Collections.Generic;

using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Formwork;

using REX.ModelSynch.Model;
using REX.ModelSynch.SolradexFrm.Main;
using Autodesk.REX.Common;

using Identity.Mapping;
using UnitConversion;
using LevelPlanes;
using MaterialManagement;
using SectionSynchronization;
using LevelSync;
using Openings;
using ColumnSynchronization;
using BeamSynchronization;
using FloorSync.Bridge;
using WallSynchronization;

namespace REX.ModelSynch.SolradexFrm
{
    /// <summary>
    /// Holds no Solradex state of its own beyond the helpers; all results are written back onto the
    /// reference elements held by m_RefModel.
    /// </summary>
    public class SynSolradexElementsActualizer
    {
        /// <summary>
        /// Shared error sink: every catch block in this class adds to it, and the same instance is
        /// passed to each synchronizer built in InitializeThisClass.
        /// </summary>
        private readonly SolradexErrorStatus m_ES;
        private readonly ReferenceModel m_RefModel;
        private readonly IRbctDotAutoCAD m_AutoCAD;
        private readonly IRbctDotRcad m_Rcad;
        private readonly IRbcxDotService m_Service;
        /// <summary>
        /// Created in the constructor with a database access mode matching the process bitness, and
        /// closed by MyDispose.
        /// </summary>
        private readonly REX.ContentGenerator.Converters.REXFamilyConverter m_Converter;

        /// <summary>
        /// Turns the integer element ids returned by the synchronizers into the UnId values stored
        /// on reference elements; a null result is treated as a failed creation.
        /// </summary>
        private UniqueIdMapper m_ADEM;
        /// <summary>
        /// This field and the helper fields below stay null until InitializeThisClass runs, so it
        /// must come before any delete or create/update pass.
        /// </summary>
        private UnitConverter m_CoordConverter;
        private LevelPlaneResolver m_LevelPlanes;
        private MaterialManager m_MaterialMang;
        private SectionConverter m_SectionMang;
        private LevelSynchronizer m_LevelMang;
        private OpeningExporter m_OpeningExporter;
        private ColumnSynchronizer m_ColumnSync;
        private BeamSynchronizer m_BeamSync;
        private FloorConverter m_FloorConverter;
        private WallExporter m_WallExporter;

        /// <summary>
        /// Only reads its ref arguments; it neither enters edit mode nor builds the synchronizers,
        /// which is left to Start and InitializeThisClass.
        /// </summary>
        public SynSolradexElementsActualizer(ref SolradexErrorStatus A_ES, ref CadObjProxy A_Cad, ref ReferenceModel A_RefModel)
        {
            m_ES      = A_ES;
            m_AutoCAD = (IRbctDotAutoCAD)A_Cad.GetAutoCAD();
            m_Rcad    = (IRbctDotRcad)A_Cad.GetRcad();
            m_Service = m_Rcad.GetFormworkService();

            m_Converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
            // IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the converter uses
            // the database access mode that matches the running process.
            if (IntPtr.Size == 4) m_Converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.EDBAccess32;
            else m_Converter.Settings.DatabaseAccess = REX.ContentGenerator.Converters.EDBAccess.EDBAccess64;

            m_RefModel = A_RefModel;
        }

        /// <summary>
        /// Enters Solradex edit mode; the result is exactly what BeginSolradexEditMode returns,
        /// since success starts as true and the non-short-circuit &amp; is used. Finish must be
        /// called afterwards to leave the mode.
        /// </summary>
        public bool Start()
        {
            bool success = true;

            IRbctDotUtilService ourUtil = m_Rcad.GetSolradexUtilService();

            success = success & (ourUtil.BeginSolradexEditMode());

            return success;
        }

        /// <summary>
        /// Build order matters: the unit converter exists before the helpers that take it, and the
        /// opening exporter is built before the floor and wall synchronizers, which receive it.
        /// Always returns true; any exception from a constructor propagates to the caller.
        /// </summary>
        public bool InitializeThisClass()
        {
            m_ADEM = new UniqueIdMapper(m_Rcad);

            m_CoordConverter = new UnitConverter(0.0);

            m_LevelPlanes = new LevelPlaneResolver(m_Rcad, m_CoordConverter);
            m_MaterialMang = new MaterialManager(m_ES, m_Rcad, m_Converter, m_CoordConverter);
            m_SectionMang = new SectionConverter(m_ES, m_Rcad, m_Converter, m_CoordConverter);
            m_LevelMang = new LevelSynchronizer(m_ES, m_Rcad, m_ADEM, m_CoordConverter, m_LevelPlanes);

            IRbcxDotJobSettings jobSettings = m_Service.GetJobSettings();
            string stCoordSeg   = jobSettings.Units.WorkUnits;
            // Work units come from the formwork job settings and are applied with "m" as the first
            // argument, after the first four helpers are built but before the element
            // synchronizers.
            m_CoordConverter.SetWorkUnits("m", stCoordSeg);

            m_OpeningExporter = new OpeningExporter(m_ES,
                m_Rcad, m_Service, m_ADEM, m_CoordConverter, m_LevelPlanes, m_SectionMang);

            m_ColumnSync = new ColumnSynchronizer(m_ES,
                m_Rcad, m_Service, m_ADEM, m_CoordConverter, m_LevelPlanes, m_MaterialMang, m_SectionMang, m_LevelMang);

            m_BeamSync = new BeamSynchronizer(m_ES,
                m_Rcad, m_Service, m_ADEM, m_CoordConverter, m_LevelPlanes, m_MaterialMang, m_SectionMang, m_LevelMang);

            m_FloorConverter = new FloorConverter(m_ES,
                m_Rcad, m_Service, m_ADEM, m_CoordConverter, m_LevelPlanes, m_MaterialMang, m_SectionMang, m_LevelMang, m_OpeningExporter);

            m_WallExporter = new WallExporter(m_ES,
                m_Rcad, m_Service, m_ADEM, m_CoordConverter, m_LevelPlanes, m_MaterialMang, m_SectionMang, m_LevelMang, m_OpeningExporter);

            return true;
        }

        /// <summary>
        /// Leaves Solradex edit mode; pairs with Start, and the result is the value returned by
        /// FinishSolradexEditMode.
        /// </summary>
        public bool Finish()
        {
            bool success = true;

            IRbctDotUtilService utilService = m_Rcad.GetSolradexUtilService();

            success = success & (utilService.FinishSolradexEditMode());

            return success;
        }

        /// <summary>
        /// Closes the family converter; always returns true, so a failure here only shows up as an
        /// exception.
        /// </summary>
        public bool MyDispose()
        {
            bool success = true;

            m_Converter.Close();

            return success;
        }

        /// <summary>
        /// Static, so it builds its own AutoCAD and Rcad references from the proxy rather than
        /// using an instance. An exception from any command is logged into ES and makes the result
        /// false.
        /// </summary>
        public static bool RefreshAcad(ref SolradexErrorStatus ES, ref CadObjProxy A_Cad)
        {
            bool success = true;

            try
            {
                IRbctDotAutoCAD AutoCAD = (IRbctDotAutoCAD)A_Cad.GetAutoCAD();
                IRbctDotRcad    Rcad    = (IRbctDotRcad)   A_Cad.GetRcad();

                // Commands are queued in order: the building view, the south-east isometric view,
                // then a model refresh.
                Rcad.SendCommandToExecute("rbcx_view_building");
                Rcad.SendCommandToExecute("_-view _seiso");

                Rcad.SendCommandToExecute("rbcx_modelrefresh");
            }
            catch (Exception e)
            {
                ES.AddError(e);
                success = false;
            }

            return success;
        }

        /// <summary>
        /// Deletes first the elements with the most dependencies.
        /// </summary>
        /// <returns></returns>
        public bool DeleteElementsInSolradexBasedOnRefModel()
        {
            // Walls are handled first, then floors, then family instances. The counts are read
            // again on each loop test, and each helper returns true, so this method returns true
            // even when elements fail.
            int ijk;

            for (ijk = 0; ijk < m_RefModel.SizeWall(); ijk++)   DeleteWallInSolradexBasedOnRefModel(m_RefModel.GetWall(ijk));
            for (ijk = 0; ijk < m_RefModel.SizeFloor(); ijk++)  DeleteFloorInSolradexBasedOnRefModel(m_RefModel.GetFloor(ijk));

            for (ijk = 0; ijk < m_RefModel.SizeFamInst(); ijk++) DeleteFamInstInSolradexBasedOnRefModel(m_RefModel.GetFamInstance(ijk));

            return true;
        }

        /// <summary>
        /// Acts only when the wall needs an update and is marked for deletion; otherwise it returns
        /// at once. An element id of 0 or an exception sets DeletionFailed, and ReportReset runs
        /// before the attempt.
        /// </summary>
        private bool DeleteWallInSolradexBasedOnRefModel(RefWall A_RefWall)
        {
            if (A_RefWall.NeedsUpdate())
            {
                if (!A_RefWall.Mark4Delete) return true;

                A_RefWall.ReportReset();

                try
                {
                    int A = m_WallExporter.GetWallElementId(A_RefWall);
                    if (A == 0) A_RefWall.DeletionFailed = true;
                }
                catch (Exception e)
                {
                    m_ES.AddError(e);
                    A_RefWall.DeletionFailed = true;
                }
                finally { }
            }
            return true;
        }

        private bool DeleteFloorInSolradexBasedOnRefModel(RefFloor A_RefFloor)
        {
            if (A_RefFloor.NeedsUpdate())
            {
                if (!A_RefFloor.Mark4Delete) return true;

                A_RefFloor.ReportReset();
                try
                {
                    int A = m_FloorConverter.FindFloorElementId(A_RefFloor);
                    if (A == 0) A_RefFloor.DeletionFailed = true;
                }
                catch (Exception e)
                {
                    m_ES.AddError(e);
                    A_RefFloor.DeletionFailed = true;
                }
                finally { }
            }
            return true;
        }

        /// <summary>
        /// Dispatches on structuralType; only Column and Beam lead to a call, so other structural
        /// types pass through without being flagged.
        /// </summary>
        private bool DeleteFamInstInSolradexBasedOnRefModel(RefFamilyInstance A_RefFam)
        {
            if (A_RefFam.NeedsUpdate())
            {
                if (!A_RefFam.Mark4Delete) return true;

                A_RefFam.ReportReset();

                try
                {
                    switch (A_RefFam.structuralType)
                    {
                        case EStructuralType.Column:
                            // The cast relies on structuralType matching the runtime type; a
                            // mismatch throws InvalidCastException, which the catch below logs and
                            // records as DeletionFailed.
                            RefColumn A = (RefColumn)A_RefFam;
                            int a = m_ColumnSync.EraseColumn(A);
                            if (a == 0) A_RefFam.DeletionFailed = true;
                            break;
                        case EStructuralType.Beam:
                            RefBeam B = (RefBeam)A_RefFam;
                            int b = m_BeamSync.GetSolradexId(B);
                            if (b == 0) A_RefFam.DeletionFailed = true;
                            break;
                    }
                }
                catch (Exception e)
                {
                    m_ES.AddError(e);
                    A_RefFam.DeletionFailed = true;
                }
                finally { }
            }
            return true;
        }

        /// <summary>
        /// The progress total is the sum of the three counts; with 3 walls, 2 floors and 5
        /// instances it is 10. Step is called once per element before processing, including
        /// elements that need no update, so progress reaches the total.
        /// </summary>
        public bool CreateAndUpdateElementsInSolradexBasedOnRefModel(ISynchronizationProgress SynchProgress)
        {
            int A = m_RefModel.SizeWall() + m_RefModel.SizeFloor() + m_RefModel.SizeFamInst();
            SynchProgress.SetStage(EnumProgressStage.Objects, A);

            int i;

            for (i = 0; i < m_RefModel.SizeWall(); i++)
            {
                SynchProgress.Step();
                CreateAndUpdateWallInSolradexBasedOnRefModel(m_RefModel.GetWall(i));
            }

            for (i = 0; i < m_RefModel.SizeFloor(); i++)
            {
                SynchProgress.Step();
                CreateAndUpdateFloorInSolradexBasedOnRefModel(m_RefModel.GetFloor(i));
            }


            for (i = 0; i < m_RefModel.SizeFamInst(); i++)
            {
                SynchProgress.Step();
                CreateAndUpdateFamInstInSolradexBasedOnRefModel(m_RefModel.GetFamInstance(i));
            }

            return true;
        }

        /// <summary>
        /// ReportReset runs for every wall that needs an update. A wall marked for creation is
        /// exported; otherwise only the update flags are checked.
        /// </summary>
        private bool CreateAndUpdateWallInSolradexBasedOnRefModel(RefWall A_RefWall)
        {
            if (A_RefWall.NeedsUpdate())
            {
                A_RefWall.ReportReset();
                if (A_RefWall.Mark4Create)
                {
                    try
                    {
                        // The returned element id is mapped to a unique id and stored on the
                        // reference wall; a null unique id counts as a failed creation, the same
                        // as an exception.
                        int A = m_WallExporter.ExportWall(A_RefWall);
                        A_RefWall.UnId = m_ADEM.GetUniqueIdForElement(A);
                        if (A_RefWall.UnId == null) A_RefWall.CreationFailed = true;
                    }
                    catch (Exception e)
                    {
                        m_ES.AddError(e);
                        A_RefWall.CreationFailed = true;
                    }
                    finally { }
                }
                else
                {
                    if (A_RefWall.UpdateLevels)
                    {

                    }

                    if (A_RefWall.UpdateLocation)
                    {

                    }

                    if (A_RefWall.UpdateMaterial)
                    {
                        // Has its own try block, so a material failure is flagged on the wall
                        // without affecting other walls.
                        try
                        {
                            bool B = m_WallExporter.SyncWallMaterial(A_RefWall);
                            if (B == false) A_RefWall.MaterialUpdateFailed = true;
                        }
                        catch (Exception e)
                        {
                            m_ES.AddError(e);
                            A_RefWall.MaterialUpdateFailed = true;
                        }
                    }
                }
            }
            return true;
        }

        private bool CreateAndUpdateFloorInSolradexBasedOnRefModel(RefFloor A_RefFloor)
        {
            if (A_RefFloor.NeedsUpdate())
            {
                A_RefFloor.ReportReset();
                if (A_RefFloor.Mark4Create)
                {
                    try
                    {
                        // Mirrors the wall path: the new floor's id is mapped to UnId, and a null
                        // id or an exception sets CreationFailed.
                        int A = m_FloorConverter.CreateFloorElement(A_RefFloor);
                        A_RefFloor.UnId = m_ADEM.GetUniqueIdForElement(A);
                        if (A_RefFloor.UnId == null) A_RefFloor.CreationFailed = true;
                    }
                    catch (Exception e)
                    {
                        m_ES.AddError(e);
                        A_RefFloor.CreationFailed = true;
                    }
                    finally { }
                }
                else
                {
                    if (A_RefFloor.UpdateLevels)
                    {

                    }

                    if (A_RefFloor.UpdateLocation)
                    {

                    }

                    if (A_RefFloor.UpdateMaterial)
                    {
                        try
                        {
                            // A false return from the layer update and an exception both end up as
                            // MaterialUpdateFailed.
                            bool B = m_FloorConverter.UpdateFloorLayer(A_RefFloor);
                            if (B == false) A_RefFloor.MaterialUpdateFailed = true;
                        }
                        catch (Exception e)
                        {
                            m_ES.AddError(e);
                            A_RefFloor.MaterialUpdateFailed = true;
                        }
                    }
                }
            }
            return true;
        }

        private bool CreateAndUpdateFamInstInSolradexBasedOnRefModel(RefFamilyInstance A_RefFam)
        {
            // The create branch dispatches on structuralType to the column or beam synchronizer.
            // In the update branch, material and section changes are applied independently.
            if (A_RefFam.NeedsUpdate())
            {
                A_RefFam.ReportReset();
                if (A_RefFam.Mark4Create)
                {
                    try
                    {
                        switch (A_RefFam.structuralType)
                        {
                            case EStructuralType.Column:
                                RefColumn A = (RefColumn)A_RefFam;
                                int a = m_ColumnSync.CreateSolradexColumn(A);
                                // UnId is set through the RefColumn view of the element, while the
                                // failure flag is set on A_RefFam.
                                A.UnId = m_ADEM.GetUniqueIdForElement(a);
                                if (A.UnId == null) A_RefFam.CreationFailed = true;
                                break;
                            case EStructuralType.Beam:
                                RefBeam B = (RefBeam)A_RefFam;
                                int b = m_BeamSync.ExportBeam(B);
                                B.UnId = m_ADEM.GetUniqueIdForElement(b);
                                if (B.UnId == null) A_RefFam.CreationFailed = true;
                                break;
                        }
                    }
                    catch (Exception e)
                    {
                        m_ES.AddError(e);
                        A_RefFam.CreationFailed = true;
                    }
                    finally { }
                }
                else
                {
                    if (A_RefFam.UpdateLevels)
                    {

                    }

                    if (A_RefFam.UpdateLocation)
                    {

                    }

                    if (A_RefFam.UpdateMaterial)
                    {
                        try
                        {
                            switch (A_RefFam.structuralType)
                            {
                                case EStructuralType.Column:
                                    RefColumn A = (RefColumn)A_RefFam;
                                    bool a = m_ColumnSync.UpdateColumnMaterial(A);
                                    if (a == false) A_RefFam.MaterialUpdateFailed = true;
                                    break;
                                case EStructuralType.Beam:
                                    RefBeam B = (RefBeam)A_RefFam;
                                    bool b = m_BeamSync.UpdateBeam(B);
                                    if (b == false) A_RefFam.MaterialUpdateFailed = true;
                                    break;
                            }
                        }
                        catch (Exception e)
                        {
                            m_ES.AddError(e);
                            A_RefFam.MaterialUpdateFailed = true;
                        }
                    }

                    // Uses a separate try from the material update, so a section update is still
                    // attempted after a material failure, and each sets its own failure flag.
                    if (A_RefFam.UpdateSection)
                    {
                        try
                        {
                            switch (A_RefFam.structuralType)
                            {
                                case EStructuralType.Column:
                                    RefColumn A = (RefColumn)A_RefFam;
                                    bool a = m_ColumnSync.UpdateColumnSection(A);
                                    if (a == false) A_RefFam.SectionUpdateFailed = true;
                                    break;
                                case EStructuralType.Beam:
                                    RefBeam B = (RefBeam)A_RefFam;
                                    bool b = m_BeamSync.UpdateProfile(B);
                                    if (b == false) A_RefFam.SectionUpdateFailed = true;
                                    break;
                            }
                        }
                        catch (Exception e)
                        {
                            m_ES.AddError(e);
                            A_RefFam.SectionUpdateFailed = true;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// When a level needs an update or is marked for creation, syncs all the levels in one batch
        /// through the level manager, which stacks the storeys from the lowest level up.
        /// </summary>
        private bool UpdateLevelsInSolradexBasedOnRefModelTypeConvert()
        {
            // All or nothing: if any level needs an update, every level is passed on. With 4
            // levels and one changed, all 4 go to SynchronizeLevels; with none changed, an empty
            // list is passed.
            List<RefLevel> ToUpdate = new List<RefLevel>();
            if (m_RefModel.LevelArr.Exists(RLev => RLev.NeedsUpdate()))
                ToUpdate.AddRange(m_RefModel.LevelArr);

            // The list is passed by ref, and the level manager's boolean result becomes this
            // method's result.
            return m_LevelMang.SynchronizeLevels(ref ToUpdate);
        }

        /// <summary>
        /// Runs the batch level sync first, then walks the same LevelArr list to reset the report
        /// of each level that needs an update. The result reflects only the batch sync.
        /// </summary>
        public bool UpdateLevelsInSolradexBasedOnRefModel()
        {
            bool success = true;

            List<RefLevel> ToUpdate = m_RefModel.LevelArr;


            success = success & UpdateLevelsInSolradexBasedOnRefModelTypeConvert();

            foreach (RefLevel RLev in ToUpdate)
            {
                if (RLev.NeedsUpdate())
                {
                    RLev.ReportReset();
                    if (RLev.Mark4Create)
                    {

                    }
                    else if (RLev.Mark4Delete)
                    {
                        try
                        {
                            RLev.DeletionFailed = true;
                        }
                        catch (Exception e)
                        {
                            m_ES.AddError(e);
                            RLev.DeletionFailed = true;
                        }
                        finally { }

                    }
                    else
                    {
                        if (RLev.UpdateLocation)
                        {

                        }

                        if (RLev.UpdateMaterial)
                        {

                        }
                    }
                }
            }

            return success;
        }

    }  // End public class SynSolradexElementsActualizer 

}  // End namespace REX.ModelSynch.SolradexFrm 
