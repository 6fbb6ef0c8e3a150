/*
 * Writes the changes recorded in a reference model into the open Revit document. Update walks
 * levels, family instances, floors and walls first, then the openings hosted by each floor and
 * wall, then openings without a host, then groups. For each level, instance, floor, wall or group
 * that reports NeedsUpdate, it creates the element, deletes it, or updates its elevation, type or
 * material; groups are only created. Each element has its own try/catch, so an exception marks
 * that element's CreationFailed or DeletionFailed flag and the walk goes on.
 */
using System;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Settings;
using REX.ModelSynch.Model;
using Autodesk.Revit.DB.Structure;
using ElementCreation;
using ElementUpdating;
using App.Conversion;

namespace REX.ModelSynch.Rvt
{
    public class SynRevitElementsActualizer
    {
        /// <summary>
        /// By their use below, mObjUpdater creates elements and openings, mParUpdater changes
        /// elevations, types and materials, and mConverter finds existing elements by unique id.
        /// </summary>
        Autodesk.Revit.ApplicationServices.Application m_app;
        RevitElementCreator mObjUpdater;
        ModelUpdater mParUpdater;
        RevitModelConverter mConverter;
        Autodesk.Revit.DB.Document mRevitDoc;

        /// <summary>
        /// All three helpers get the same application, command data and family converter. The
        /// document is taken once from the active UI document, so deletions act on whichever
        /// document was active at construction.
        /// </summary>
        public SynRevitElementsActualizer(ref Autodesk.Revit.ApplicationServices.Application revit, ref ExternalCommandData commandData, ref RVTFamilyConverter rvtFC)
        {
            m_app = revit;
            mObjUpdater = new RevitElementCreator(ref m_app, ref commandData, ref rvtFC);
            mParUpdater = new ModelUpdater(ref m_app, ref commandData, ref rvtFC);
            mConverter = new RevitModelConverter(m_app, ref commandData, ref rvtFC);
            mRevitDoc = commandData.Application.ActiveUIDocument.Document;
        }

        /// <summary>
        /// Reads the model only through its size and get methods and never reassigns it, although
        /// it is passed by ref.
        /// </summary>
        public void Update(ref ReferenceModel model, ISynchronizationProgress SynchProgress)
        {
            // Total for the progress stage: the five sizes whose loops below call Step once per
            // item.
            int step = model.SizeLevel() + model.SizeFamInst() + model.SizeFloor() + model.SizeWall() + model.SizeOpenings();
            SynchProgress.SetStage(EnumProgressStage.REX_SYSTEM_PREPARING_UPDATE, step);
            Create_Errors retCreatingState;
            for (int i = 0; i < model.SizeLevel(); i++)
            {
                // Steps before the level is read, so an item that fails still counts toward
                // progress.
                SynchProgress.Step();
                RefLevel RL = null;
                try
                {
                retCreatingState = Create_Errors.eNOT_CREATED;
                RL = model.GetLevel(i);
                if (RL.NeedsUpdate())
                {
                    RL.ReportReset();
                    // The marks are checked in the order create, delete, update, so an element
                    // marked for both creation and deletion is only created.
                    if (RL.Mark4Create)
                    {
                        retCreatingState = mObjUpdater.CreateLevel(ref RL);
                        // A create call that returns eNOT_CREATED is recorded on the reference
                        // instead of being thrown.
                        if (retCreatingState == Create_Errors.eNOT_CREATED)
                        {
                            RL.CreationFailed = true;
                        }
                    }
                    else if (RL.Mark4Delete)
                    {///удаляем элемент
                     // поиск элемента по UniqueId
                        ElementId TekElId = mConverter.FindLevel(RL.GetUniqueId()).Id;
                        // If FindLevel above returns null, reading .Id throws, and the catch turns
                        // that into DeletionFailed.
                        Element elem = mRevitDoc.get_Element(TekElId);
                        mRevitDoc.Delete(elem);
                        // Success is judged by looking the id up again after Delete; an element
                        // that is still present marks DeletionFailed.
                        if (mRevitDoc.get_Element(TekElId) != null)
                            RL.DeletionFailed = true;
                    }
                    else
                    {
                        if (RL.UpdateLocation)
                        {
                            mParUpdater.UpdateLevelElevation(ref RL);
                        }
                    }
                }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                    // An element with neither mark, meaning an update, gets no flag when it
                    // throws; if GetLevel itself fails, RL stays null and nothing is marked.
                    if (RL != null)
                    {
                        if (RL.Mark4Create)
                            RL.CreationFailed = true;
                        else if (RL.Mark4Delete)
                            RL.DeletionFailed = true;
                    }
                }
            }
            for (int i = 0; i < model.SizeFamInst(); i++)
            {
                SynchProgress.Step();
                RefFamilyInstance RI = null;
                try
                {
                    retCreatingState = Create_Errors.eNOT_CREATED;
                    RI = model.GetFamInstance(i);
                    if (RI.NeedsUpdate())
                    {
                        RI.ReportReset();
                        if (RI.Mark4Create)
                        {
                            retCreatingState = mObjUpdater.CreateFamilyInstance(ref RI);
                            if (retCreatingState == Create_Errors.eNOT_CREATED)
                            {
                                RI.CreationFailed = true;
                            }
                        }
                        else if (RI.Mark4Delete)
                        {///удаляем элемент
                            // Passes the found instance straight to Delete, then judges success by
                            // searching for the unique id again.
                            FamilyInstance TekElId = mConverter.FindFamilyInstance(RI.UnId);
                            mRevitDoc.Delete(TekElId);
                            if (mConverter.FindFamilyInstance(RI.UnId) != null)
                                RI.DeletionFailed = true;
                        }
                        else
                        {
                            if (RI.UpdateMaterial)
                            {//Обновление материала
                                mParUpdater.UpdateFamilyMaterial(ref RI);
                            }

                            // A result other than eOK is recorded as SectionUpdateFailed, and the
                            // material step below still runs.
                            if (RI.UpdateSection)
                            {//Обновление типоразмера
                                if (mParUpdater.UpdateFamilySymbol(ref RI) != Update_Errors.eOK)
                                    RI.SectionUpdateFailed = true;
                            }

                            if (RI.UpdateMaterial)
                            {
                                if (mParUpdater.UpdateFamilyMaterial(ref RI) != Update_Errors.eOK)
                                    RI.MaterialUpdateFailed = true;
                            }

                        }
                    }

                }
                catch (Exception e)
                {
                    string s = e.Message;
                    // Follows the same rule as for levels: only a create or delete mark turns an
                    // exception into a flag.
                    if (RI != null)
                    {
                        if (RI.Mark4Create)
                            RI.CreationFailed = true;
                        else if (RI.Mark4Delete)
                            RI.DeletionFailed = true;
                    }
                }
            }

            for (int i = 0; i < model.SizeFloor(); i++)
            {
                SynchProgress.Step();
                RefFloor RF = null;
                try
                {
                    retCreatingState = Create_Errors.eNOT_CREATED;
                    RF = model.GetFloor(i);
                    if (RF.NeedsUpdate())
                    {
                        RF.ReportReset();
                        if (RF.Mark4Create)
                        {
                            retCreatingState = mObjUpdater.CreateFloor(ref RF);
                            if (retCreatingState == Create_Errors.eNOT_CREATED)
                            {
                                RF.CreationFailed = true;
                            }
                        }
                        else if (RF.Mark4Delete)
                        {///удаляем элемент
                            Floor TekElId = mConverter.FindFloor(RF.UnId);
                        mRevitDoc.Delete(TekElId);
                            if (mConverter.FindFloor(RF.UnId) != null)
                                RF.DeletionFailed = true;

                        }
                        else
                        {
                            // For floors, only the floor type can change in this branch; no
                            // location or material update is handled here.
                            if (RF.UpdateSection)
                            {//Обновление типа перекрытия
                            if (mParUpdater.UpdateFloorType(ref RF) != Update_Errors.eOK)
                                RF.SectionUpdateFailed = true;
                            }

                        }
                    }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                    if (RF != null)
                    {
                        if (RF.Mark4Create)
                            RF.CreationFailed = true;
                        else if (RF.Mark4Delete)
                            RF.DeletionFailed = true;
                    }
                }
            }


            // Walls follow the same rules as floors: create, delete by unique id, or change the
            // type through UpdateWallType.
            for (int i = 0; i < model.SizeWall(); i++)
            {
                SynchProgress.Step();
                RefWall RW = null;
                try
                {
                    retCreatingState = Create_Errors.eNOT_CREATED;
                    RW = model.GetWall(i);
                    if (RW.NeedsUpdate())
                    {
                        RW.ReportReset();
                        if (RW.Mark4Create)
                        {
                            retCreatingState = mObjUpdater.CreateWall(ref RW);
                            if (retCreatingState == Create_Errors.eNOT_CREATED)
                            {
                                RW.CreationFailed = true;
                            }
                        }
                        else if (RW.Mark4Delete)
                        {///удаляем элемент
                            Wall TekElId = mConverter.FindWall(RW.UnId);
                            mRevitDoc.Delete(TekElId);
                            if (mConverter.FindWall(RW.UnId) != null)
                                RW.DeletionFailed = true;

                        }
                        else
                        {
                            if (RW.UpdateSection)
                            {//Обновление типа стены
                            if (mParUpdater.UpdateWallType(ref RW) != Update_Errors.eOK)
                                RW.SectionUpdateFailed = true;
                            }

                        }
                    }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                    if (RW != null)
                    {
                        if (RW.Mark4Create)
                            RW.CreationFailed = true;
                        else if (RW.Mark4Delete)
                            RW.DeletionFailed = true;
                    }
                }
            }

            // Runs after the floor and wall passes, so the hosts created or deleted above are
            // already settled. Openings are sent for every floor, whether or not it needed an
            // update, and these two passes do not advance the progress bar.
            for (int i = 0; i < model.SizeFloor(); i++)
            {
                try
                {
                    RefFloor RWfloor = model.GetFloor(i);
                    for (int y = 0; y < RWfloor.openingsArray.Count; y++)
                    {
                        RefOpening opening = RWfloor.openingsArray[y].OpeningRef;
                        // UnId is passed by ref, so CreateOpening can write back to the floor's
                        // field. An exception skips the rest of this floor's openings without
                        // setting any flag, and the loop moves on to the next floor.
                        mObjUpdater.CreateOpening(ref opening, ref RWfloor.UnId);
                    }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                }
            }

            for (int i = 0; i < model.SizeWall(); i++)
            {
                try
                {
                    RefWall RWwall = model.GetWall(i);
                    for (int y = 0; y < RWwall.openingsArray.Count; y++)
                    {
                        RefOpening opening = RWwall.openingsArray[y].OpeningRef;
                        // Same as the floor pass, passing the wall's UnId by ref.
                        mObjUpdater.CreateOpening(ref opening, ref RWwall.UnId);
                    }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                }
            }

            for (int i = 0; i < model.SizeOpenings(); i++)
            {
                // Each free opening steps the progress bar, which matches its share of the stage
                // total.
                SynchProgress.Step();
                try
                {
                    RefOpening RO = model.GetOpening(i);
                    // Hosted openings are skipped here; the passes above reach openings through
                    // each host's openingsArray instead.
                    if (!RO.IsAttachedToHost)
                        mObjUpdater.CreateOpeningFromRef(ref RO);
                }
                catch (Exception e)
                {
                    string s = e.Message;
                }
            }

            // Groups are only created: a group marked for deletion or update gets nothing more
            // than ReportReset.
            for (int i = 0; i < model.SizeGroups(); i++)
            {
                SynchProgress.Step();
                RefGroup RG = null;
                try
                {
                    retCreatingState = Create_Errors.eNOT_CREATED;
                    RG = model.GetGroup(i);
                    if (RG.NeedsUpdate())
                    {
                        RG.ReportReset();
                        if (RG.Mark4Create)
                        {
                            retCreatingState = mObjUpdater.CreateGroup(ref RG);
                            if (retCreatingState == Create_Errors.eNOT_CREATED)
                            {
                                RG.CreationFailed = true;
                            }
                        }

                    }
                }
                catch (Exception e)
                {
                    string s = e.Message;
                    // Unlike the other passes, a failure here can set only CreationFailed.
                    if (RG != null && RG.Mark4Create)
                        RG.CreationFailed = true;
                }
            }
        }
    }
}
